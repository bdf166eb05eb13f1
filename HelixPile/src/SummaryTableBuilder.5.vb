Imports BinaryResources
Imports TextDecoder

Partial Module SummaryTableBuilder

#Region "B.4.2 Wall Calculation String"
    ''' <summary>
    ''' Builds the calculation description text for one wall in five parts. A heading is chosen by
    ''' wall type. Section and material text is added by wall type and reinforcement flags. A
    ''' support text depends on the active supports of stage wpg of wall waz in Prj. Wall-friction
    ''' text comes from GenerateWallStringWallFriction, and a passive elevation note is added last.
    ''' Everything is joined at the end with CalName. This method assigns none of its own ByRef
    ''' parameters. Unit, when given, replaces the project wall only for the friction text.
    ''' </summary>
    Public Function RETURN_WallString(ByRef Wall As WallDesign.Wall, ByRef XS_FE As String, ByRef WK As Integer, ByRef Cal As ProjectInfoHelper.ProjectInfo2, ByRef AnchorCapacity As Boolean, ByRef Prj As DesignSection, ByRef wpg As Integer, ByRef waz As Integer, ByRef Use_ASIC As Boolean, ByRef Inp As CountryLookup.ProjectModel, Optional Unit As WallAnalysis.RetainingWall = Nothing) As String
        ' readyWall starts False and changes only inside the SizeStandard test below, where it is
        ' set to CBool(GetInt(0)).
        Dim readyWall As Boolean
        Dim ActiveSupportIndices As Integer()
        ' Stays False unless the timber branch of wall type 10 finds the matching MemberKind. It
        ' is then passed to ReturnFb and used in the wet-use test.
        Dim GFB_Exist As Boolean
        'Document Wall Types
        Dim str As String = ""
        Dim CalName As String = ""
        ' These two defaults hold only while WK is below GetInt(3). Further down, cal_nam_fc_text
        ' is set to Cal.Solvent without that test, so after that point only cal_nam_rbf_text still
        ' depends on WK.
        Dim cal_nam_fc_text As String = Decode("", 58836)
        Dim cal_nam_rbf_text As String = Decode("", 59198)
        Dim cal_string As String = ""
        Dim FyStr As String = ""
        ' The test reads design section GetInt(1) of Inp, not the Prj section passed in. It
        ' decides which of the two Decode texts becomes FyStr.
        If Inp.DesignSections(GetInt(1)).SizeStandard <> GetInt(0) Then
            readyWall = CBool(GetInt(0))
        End If

        ' FyStr is placed into nearly every material block below. Changing its choice changes the
        ' text around every yield and strength value in the output.
        If readyWall = True Then
            FyStr = Decode("", 59398)
        Else
            FyStr = Decode("", 61094)
        End If
        ' When WK reaches the threshold, the texts placed after heights and strengths come from
        ' Cal instead of the Decode defaults.
        If WK >= GetInt(3) Then
            cal_nam_fc_text = Cal.Solvent
            cal_nam_rbf_text = Cal.Finish
        End If
        ' CalName is passed separately to the final join, not folded into str, so it survives
        ' every later reassignment of str.
        CalName = Wall.Name & Decode("", 62815) & XS_FE
        ' First pass, the heading. Each wall type from 0 to 12 sets str to a base text, and most
        ' replace it with another text when Use_ASIC is set. Types 2, 3, 6, 8 and 10 ignore
        ' Use_ASIC here. Any other WallType value leaves str as an empty string.
        Select Case Wall.WallType
            Case 0
                str = Decode("", 60609)
                If Use_ASIC = True Then
                    str = Decode("", 59094)
                End If
                ' For type 0 the class indices GetInt(78) and GetInt(172) take a fixed suffix, and
                ' the reinforcement texts are skipped. These are the same two indices the section
                ' pass checks first for type 0.
                If Wall.WallTypeClassIndex = GetInt(78) Or Wall.WallTypeClassIndex = GetInt(172) Then
                    str += Decode("", 60323)
                Else
                    If Wall.UseReinforcement Then
                        If Not Use_ASIC Then
                            If Wall.UsePlainConcrete = False Then
                                str += Decode("", 59556)
                            Else
                                str += Decode("", 57848)
                            End If
                        Else
                            ' With Use_ASIC the reinforcement choice assigns str rather than
                            ' appending to it, so the heading chosen above is dropped for
                            ' reinforced type 0 walls.
                            If Wall.UsePlainConcrete = False Then
                                str = Decode("", 61972)
                            Else
                                str = Decode("", 57740)
                            End If
                        End If
                    End If
                End If
            Case 1
                str = Decode("", 60522)
                If Use_ASIC = True Then
                    str = Decode("", 59493)
                End If
            Case 2
                str = Decode("", 61809)
                ' Type 2 appends its reinforcement text and never replaces it, whatever Use_ASIC
                ' is.
                If Wall.UseReinforcement Then
                    If Not Wall.UsePlainConcrete Then
                        str += Decode("", 58734)
                    Else
                        str += Decode("", 57766)
                    End If
                End If
            Case 3
                str = Decode("", 62796)
                ' Type 3 appends the same two Decode texts that non-ASIC type 0 uses for its
                ' reinforced and plain-concrete walls.
                If Wall.UseReinforcement Then
                    If Not Wall.UsePlainConcrete Then
                        str += Decode("", 59556)
                    Else
                        str += Decode("", 57848)
                    End If
                End If
            Case 4
                str = Decode("", 60977)
                If Use_ASIC = True Then
                    str = Decode("", 63439)
                End If
                ' The class checks come after the Use_ASIC choice, so for class GetInt(75) or
                ' GetInt(76) they overwrite it. Inside each, Use_ASIC again picks the alternative
                ' text.
                If Wall.WallTypeClassIndex = GetInt(75) Then
                    str = Decode("", 60593)
                    If Use_ASIC = True Then
                        str = Decode("", 58957)
                    End If
                End If
                If Wall.WallTypeClassIndex = GetInt(76) Then
                    str = Decode("", 60593)
                    If Use_ASIC = True Then
                        str = Decode("", 58957)
                    End If
                End If
            Case 5
                str = Decode("", 61864)
                If Use_ASIC = True Then
                    str = Decode("", 59559)
                End If
            Case 6
                str = Decode("", 59048)
            Case 7
                str = Decode("", 61486)
                If Use_ASIC = True Then
                    str = Decode("", 61585)
                End If
            Case 8
                str = Decode("", 59259)
            Case 9
                str = Decode("", 59675)
                If Use_ASIC = True Then
                    str = Decode("", 60195)
                End If
            Case 10
                str = Decode("", 62171)
                ' For type 10, class GetInt(174) swaps the heading. The section pass tests the
                ' same index to choose steel over timber.
                If Wall.WallTypeClassIndex = GetInt(174) Then
                    str = Decode("", 59392)
                End If

            Case 11
                str = Decode("", 58647)
                If Use_ASIC = True Then
                    str = Decode("", 58639)
                End If
            Case 12
                str = Decode("", 57516)
                If Use_ASIC = True Then
                    str = Decode("", 57657)
                End If
        End Select

        Dim str_list As String()
        ' When the global NoNegativeWaves flag is set, Sact, Spass and Swater are added to the
        ' heading, each rounded to GetInt(2) digits.
        If SupportDrawingModule.NoNegativeWaves Then
            ' Every block below follows this pattern. It makes an array of GetInt(n) - 1 slots,
            ' puts the text built so far in slot GetInt(1), fills other slots, and joins them with
            ' String.Concat. Concat takes slots in index order and treats Nothing slots as empty,
            ' so the output order follows the values GetInt returns, not the order of the
            ' statements. Any index written must be inside the array, or an
            ' IndexOutOfRangeException is raised.
            str_list = New String(GetInt(18) - 1) {}
            str_list(GetInt(1)) = str
            str_list(GetInt(0)) = Decode("", 58386)
            str_list(GetInt(3)) = CStr(Math.Round(Wall.Sact, GetInt(2)))
            str_list(GetInt(2)) = Decode("", 60899)
            str_list(GetInt(15)) = CStr(Math.Round(Wall.Spass, GetInt(2)))
            str_list(GetInt(16)) = Decode("", 60283)
            str_list(GetInt(17)) = CStr(Math.Round(Wall.Swater, GetInt(2)))
            str = String.Concat(str_list)
        End If

        ' These Cal texts are read once and reused across all wall types. The passive elevation
        ' note at the end reads Prj.ProjectInfo.Panel instead of Cal.Panel.
        Dim cal_str As String = Cal.Pattern
        Dim distance_str As String = Cal.Panel
        Dim Pan_str As String = Cal.Sealant
        ' From here on cal_nam_fc_text equals Cal.Solvent whatever WK is. Blocks that use
        ' Cal.Solvent directly therefore produce the same text as blocks that use cal_nam_fc_text.
        cal_nam_fc_text = Cal.Solvent
        ' The same Decode piece ends many blocks below and also starts and ends the support text,
        ' so it works as the divider between parts of the output.
        str += Decode("", 59221)
        Dim XC_str As String = Decode("", 61504)
        Dim YC_str As String = Decode("", 58135)
        ' XC_str and YC_str are placed before the section moduli. Their choice depends on the
        ' global UnitConversions.StageCount, not on Cal.
        If UnitConversions.StageCount = GetInt(0) Then
            XC_str = Decode("", 63287)
            YC_str = Decode("", 58677)
        End If
        ' Second pass, the section and material text. Wall type 6 has no case here, so its output
        ' has only the heading. Values outside 0 to 12 add nothing.
        Select Case Wall.WallType
            Case 0
                ' Type 0 in class GetInt(78): wall width rounded to GetInt(2) digits, spacing S,
                ' then the BaseStrength of the timber material that Wall.TimberMatIndex selects in
                ' Inp.StructuralMaterials.
                If Wall.WallTypeClassIndex = GetInt(78) Then
                    str_list = New String(GetInt(21) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61188)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Width, GetInt(2)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = Cal.Panel
                    str_list(GetInt(16)) = Decode("", 61279)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = distance_str
                    str_list(GetInt(20)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    str_list = New String(GetInt(18) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60551)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 57440)
                    str_list(GetInt(15)) = CStr(Math.Round(Inp.StructuralMaterials(Wall.TimberMatIndex).BaseStrength, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                ElseIf Wall.WallTypeClassIndex = GetInt(172) Then
                    str_list = New String(GetInt(21) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 58671)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Width, GetInt(2)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = Cal.Panel
                    str_list(GetInt(16)) = Decode("", 61279)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = distance_str
                    str_list(GetInt(20)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    str_list = New String(GetInt(18) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60551)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 57440)
                    str_list(GetInt(15)) = CStr(Math.Round(Inp.StructuralMaterials(Wall.TimberMatIndex).BaseStrength, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                ElseIf Not Wall.UseReinforcement Then
                    Dim cal_string2 As String = ""
                    If Wall.UseDoubleChannel Then
                        cal_string2 = Decode("", 59141)
                    End If
                    str_list = New String(GetInt(25) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61334)
                    str_list(GetInt(3)) = cal_string2
                    str_list(GetInt(2)) = Wall.Beam.DES
                    str_list(GetInt(15)) = Decode("", 61415)
                    str_list(GetInt(16)) = XC_str
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.Beam.Sxx, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = cal_str
                    str_list(GetInt(20)) = Decode("", 61279)
                    str_list(GetInt(21)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(22)) = Decode("", 62815)
                    str_list(GetInt(23)) = distance_str
                    str_list(GetInt(24)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    str_list = New String(GetInt(18) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60583)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 60822)
                    str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                ElseIf Not Wall.UsePlainConcrete Then
                    ' Reinforced, non-plain walls branch on the prestress type of
                    ' Diaphragm(GetInt(1)). Every diaphragm value in this method comes from that
                    ' one diaphragm.
                    Select Case Wall.Diaphragm(GetInt(1)).PrestressType()
                        Case 0
                            ' With user rebars only the height and spacing are listed. Otherwise
                            ' the top bar from RStop(GetInt(1)) adds its Position2 and bar name.
                            If Wall.Diaphragm(GetInt(1)).UseUserRebars Then
                                str_list = New String(GetInt(21) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 61188)
                                str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                                str_list(GetInt(2)) = Decode("", 62815)
                                str_list(GetInt(15)) = cal_nam_rbf_text
                                str_list(GetInt(16)) = Decode("", 63068)
                                str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                                str_list(GetInt(18)) = Decode("", 62815)
                                str_list(GetInt(19)) = distance_str
                                str_list(GetInt(20)) = Decode("", 59033)
                                str = String.Concat(str_list)
                            Else
                                str_list = New String(GetInt(25) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 61188)
                                str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                                str_list(GetInt(2)) = Decode("", 62815)
                                str_list(GetInt(15)) = cal_nam_rbf_text
                                str_list(GetInt(16)) = Decode("", 61415)
                                str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                                str_list(GetInt(18)) = Decode("", 57754)
                                str_list(GetInt(19)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                                str_list(GetInt(20)) = Decode("", 61279)
                                str_list(GetInt(21)) = CStr(Math.Round(Wall.S, GetInt(3)))
                                str_list(GetInt(22)) = Decode("", 62815)
                                str_list(GetInt(23)) = distance_str
                                str_list(GetInt(24)) = Decode("", 59033)
                                str = String.Concat(str_list)
                            End If
                            ' Non-GFRP walls list FyRebar and Fc. GFRP walls list the name of the
                            ' Inp.GFRP_Materials entry that Wall.GFRPmatIndex selects, plus Fc,
                            ' with no rebar yield.
                            If Not Wall.UseGFRP Then
                                str_list = New String(GetInt(23) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 60583)
                                str_list(GetInt(3)) = FyStr
                                str_list(GetInt(2)) = Decode("", 59769)
                                str_list(GetInt(15)) = CStr(Math.Round(Wall.FyRebar, GetInt(3)))
                                str_list(GetInt(16)) = Decode("", 62815)
                                str_list(GetInt(17)) = cal_nam_fc_text
                                str_list(GetInt(18)) = Decode("", 59392)
                                str_list(GetInt(19)) = FyStr
                                str_list(GetInt(20)) = Decode("", 60478)
                                str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                                str_list(GetInt(22)) = cal_nam_fc_text
                                str = String.Concat(str_list)
                            Else
                                str_list = New String(GetInt(19) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 60906)
                                str_list(GetInt(3)) = Inp.GFRP_Materials(Wall.GFRPmatIndex).Name
                                str_list(GetInt(2)) = Decode("", 59392)
                                str_list(GetInt(15)) = FyStr
                                str_list(GetInt(16)) = Decode("", 60478)
                                str_list(GetInt(17)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                                str_list(GetInt(18)) = cal_nam_fc_text
                                str = String.Concat(str_list)
                            End If
                        ' Select Case takes the first case that matches. This branch runs only
                        ' when PrestressType() equals GetInt(0) and the literal 0 above did not
                        ' match first.
                        Case GetInt(0)
                            ' A diaphragm of Type 0 lists height and flange width. Other types
                            ' list height only, followed by the divider piece.
                            If Wall.Diaphragm(GetInt(1)).Type = 0 Then
                                str_list = New String(GetInt(24) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 58847)
                                str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                                str_list(GetInt(2)) = Decode("", 62815)
                                str_list(GetInt(15)) = cal_nam_rbf_text
                                str_list(GetInt(16)) = Decode("", 61395)
                                str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).FlangeWidth, GetInt(3)))
                                str_list(GetInt(18)) = cal_nam_rbf_text
                                str_list(GetInt(19)) = Decode("", 61279)
                                str_list(GetInt(20)) = CStr(Math.Round(Wall.S, GetInt(3)))
                                str_list(GetInt(21)) = Decode("", 62815)
                                str_list(GetInt(22)) = distance_str
                                str_list(GetInt(23)) = Decode("", 59033)
                                str = String.Concat(str_list)
                            Else
                                str_list = New String(GetInt(17) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 61188)
                                str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                                str_list(GetInt(2)) = Decode("", 62815)
                                str_list(GetInt(15)) = cal_nam_rbf_text
                                str_list(GetInt(16)) = Decode("", 59221)
                                str = String.Concat(str_list)
                            End If
                            str_list = New String(GetInt(18) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 60874)
                            str_list(GetInt(3)) = FyStr
                            str_list(GetInt(2)) = Decode("", 60478)
                            str_list(GetInt(15)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(16)) = cal_nam_fc_text
                            str_list(GetInt(17)) = Decode("", 59221)
                            str = String.Concat(str_list)
                            ' The prestress description from ReturnReinfDescribe(Prj.ProjectInfo)
                            ' follows the concrete strength with no divider of its own.
                            str += Wall.Diaphragm(GetInt(1)).Prestress.ReturnReinfDescribe(Prj.ProjectInfo)
                    End Select
                    ' The fiber text is appended after a divider for either prestress case. Its
                    ' content comes from WallStringFiberReinforcement.
                    If Wall.Diaphragm(GetInt(1)).UseFiberReinforcement Then
                        str = str & Decode("", 59221) & WallStringFiberReinforcement(Wall, Cal)
                    End If
                Else
                    ' Plain-concrete walls list height and spacing first. PlainConcreteCodeMode
                    ' then picks the strength wording.
                    str_list = New String(GetInt(21) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61188)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = cal_nam_rbf_text
                    str_list(GetInt(16)) = Decode("", 61279)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = distance_str
                    str_list(GetInt(20)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    Select Case Wall.PlainConcreteCodeMode
                        ' Mode 0 lists the stored FcTP value, several FyStr-separated pieces and
                        ' Fc.
                        Case 0
                            str_list = New String(GetInt(23) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 59795)
                            str_list(GetInt(3)) = FyStr
                            str_list(GetInt(2)) = Decode("", 62498)
                            str_list(GetInt(15)) = CStr(Math.Round(Wall.FcTP, GetInt(3)))
                            str_list(GetInt(16)) = Decode("", 60278)
                            str_list(GetInt(17)) = FyStr
                            str_list(GetInt(18)) = Decode("", 62118)
                            str_list(GetInt(19)) = FyStr
                            str_list(GetInt(20)) = Decode("", 59821)
                            str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(22)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                        ' The GetInt(0) case lists a tension value computed on the fly. It is
                        ' ACI_318_fcTension(Wall.Fc, Cal, Nothing) times GetDouble(111), rounded
                        ' to GetInt(3) digits, and it is followed by the global
                        ' GeometryHelpers.ConfigTextTwo text.
                        Case GetInt(0)
                            str_list = New String(GetInt(22) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 59106)
                            str_list(GetInt(3)) = GeometryHelpers.ConfigTextTwo
                            str_list(GetInt(2)) = Decode("", 63519)
                            str_list(GetInt(15)) = CStr(Math.Round(GetDouble(111) * ShearDesign.ShearCalculator.ACI_318_fcTension(Wall.Fc, Cal, Nothing), GetInt(3)))
                            ' Cal.Solvent gives the same text that types 2 and 3 take from
                            ' cal_nam_fc_text at this slot.
                            str_list(GetInt(16)) = Cal.Solvent
                            str_list(GetInt(17)) = Decode("", 60654)
                            str_list(GetInt(18)) = FyStr
                            str_list(GetInt(19)) = Decode("", 59821)
                            str_list(GetInt(20)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(21)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                    End Select
                End If
            Case 1
                ' OptionFlagJ is a project-wide flag. With it on, a sheet whose Zxx is at most
                ' GetDouble(8) lists only Sxx with the YC_str pieces, and a larger Zxx also adds
                ' Zxx and its units. With it off, only Sxx is listed.
                If CountryLookup.Project3D.OptionFlagJ Then
                    If Wall.Sheet.Zxx <= GetDouble(8) Then
                        str_list = New String(GetInt(24) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 60910)
                        str_list(GetInt(3)) = Wall.Sheet.Designation
                        str_list(GetInt(2)) = Decode("", 61415)
                        str_list(GetInt(15)) = XC_str
                        str_list(GetInt(16)) = CStr(Math.Round(Wall.Sheet.Sxx, GetInt(3)))
                        str_list(GetInt(17)) = Decode("", 62815)
                        str_list(GetInt(18)) = cal_str
                        str_list(GetInt(19)) = Decode("", 57866)
                        str_list(GetInt(20)) = distance_str
                        str_list(GetInt(21)) = Decode("", 61415)
                        str_list(GetInt(22)) = YC_str
                        str_list(GetInt(23)) = Decode("", 57563)
                        str = String.Concat(str_list)
                    Else
                        ' In this variant the closing divider sits in slot GetInt(14), so its
                        ' place in the output is set by that index, not by being written last.
                        str_list = New String(GetInt(66) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 60910)
                        str_list(GetInt(3)) = Wall.Sheet.Designation
                        str_list(GetInt(2)) = Decode("", 61415)
                        str_list(GetInt(15)) = XC_str
                        str_list(GetInt(16)) = CStr(Math.Round(Wall.Sheet.Sxx, GetInt(3)))
                        str_list(GetInt(17)) = Decode("", 62815)
                        str_list(GetInt(18)) = cal_str
                        str_list(GetInt(19)) = Decode("", 57866)
                        str_list(GetInt(20)) = distance_str
                        str_list(GetInt(21)) = Decode("", 61415)
                        str_list(GetInt(22)) = YC_str
                        str_list(GetInt(23)) = Decode("", 60478)
                        str_list(GetInt(24)) = CStr(Math.Round(Wall.Sheet.Zxx, GetInt(3)))
                        str_list(GetInt(25)) = Decode("", 62815)
                        str_list(GetInt(26)) = cal_str
                        str_list(GetInt(27)) = Decode("", 57866)
                        str_list(GetInt(28)) = distance_str
                        str_list(GetInt(14)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    End If
                Else
                    str_list = New String(GetInt(22) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60910)
                    str_list(GetInt(3)) = Wall.Sheet.Designation
                    str_list(GetInt(2)) = Decode("", 61415)
                    str_list(GetInt(15)) = XC_str
                    str_list(GetInt(16)) = CStr(Math.Round(Wall.Sheet.Sxx, GetInt(3)))
                    str_list(GetInt(17)) = Decode("", 62815)
                    str_list(GetInt(18)) = cal_str
                    str_list(GetInt(19)) = Decode("", 57866)
                    str_list(GetInt(20)) = distance_str
                    str_list(GetInt(21)) = Decode("", 59221)
                    str = String.Concat(str_list)
                End If
                ' All three sheet variants end with the steel yield block. It uses a different
                ' Decode piece before FySteel than the beam blocks do.
                str_list = New String(GetInt(18) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60583)
                str_list(GetInt(3)) = FyStr
                str_list(GetInt(2)) = Decode("", 63452)
                str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                str_list(GetInt(16)) = Decode("", 62815)
                str_list(GetInt(17)) = cal_nam_fc_text
                str = String.Concat(str_list)
            Case 2
                ' Type 2 follows the type 0 paths, but its unreinforced steel block also lists Fc.
                ' Reinforced type 2 walls skip the prestress branch and always list rebars.
                If Not Wall.UseReinforcement Then
                    Dim cal_string2 As String = ""
                    If Wall.UseDoubleChannel Then
                        cal_string2 = Decode("", 59141)
                    End If
                    str_list = New String(GetInt(25) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61334)
                    str_list(GetInt(3)) = cal_string2
                    str_list(GetInt(2)) = Wall.Beam.DES
                    str_list(GetInt(15)) = Decode("", 61415)
                    str_list(GetInt(16)) = XC_str
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.Beam.Sxx, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = cal_str
                    str_list(GetInt(20)) = Decode("", 61279)
                    str_list(GetInt(21)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(22)) = Decode("", 62815)
                    str_list(GetInt(23)) = distance_str
                    str_list(GetInt(24)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    str_list = New String(GetInt(23) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60583)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 60822)
                    str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str_list(GetInt(18)) = Decode("", 59392)
                    str_list(GetInt(19)) = FyStr
                    str_list(GetInt(20)) = Decode("", 60478)
                    str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                    str_list(GetInt(22)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                    ' A separate concrete strength is added only when UnreinforcedConcMatIndex is
                    ' at least GetInt(1). That strength is the Fc of that Inp.Concrete entry.
                    If Wall.UnreinforcedConcMatIndex >= GetInt(1) Then
                        str = str & Decode("", 59488) & CStr(Math.Round(Inp.Concrete(Wall.UnreinforcedConcMatIndex).Fc, GetInt(3))) & FyStr
                    End If
                ElseIf Not Wall.UsePlainConcrete Then
                    ' The bar layout matches reinforced type 0: user rebars give height and
                    ' spacing, and otherwise the top bar position and name are listed too.
                    If Wall.Diaphragm(GetInt(1)).UseUserRebars Then
                        str_list = New String(GetInt(21) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 61188)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 63068)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = distance_str
                        str_list(GetInt(20)) = Decode("", 59033)
                        str = String.Concat(str_list)
                    Else
                        str_list = New String(GetInt(25) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 61188)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 61415)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 57754)
                        str_list(GetInt(19)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                        str_list(GetInt(20)) = Decode("", 61279)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(22)) = Decode("", 62815)
                        str_list(GetInt(23)) = distance_str
                        str_list(GetInt(24)) = Decode("", 59033)
                        str = String.Concat(str_list)
                    End If
                    If Wall.UseGFRP = False Then
                        str_list = New String(GetInt(23) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 60583)
                        str_list(GetInt(3)) = FyStr
                        str_list(GetInt(2)) = Decode("", 59769)
                        str_list(GetInt(15)) = CStr(Math.Round(Wall.FyRebar, GetInt(3)))
                        str_list(GetInt(16)) = Decode("", 62815)
                        str_list(GetInt(17)) = cal_nam_fc_text
                        str_list(GetInt(18)) = Decode("", 59392)
                        str_list(GetInt(19)) = FyStr
                        str_list(GetInt(20)) = Decode("", 60478)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                        str_list(GetInt(22)) = cal_nam_fc_text
                        str = String.Concat(str_list)
                    Else
                        str_list = New String(GetInt(19) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 60906)
                        str_list(GetInt(3)) = Inp.GFRP_Materials(Wall.GFRPmatIndex).Name
                        str_list(GetInt(2)) = Decode("", 59392)
                        str_list(GetInt(15)) = FyStr
                        str_list(GetInt(16)) = Decode("", 60478)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                        str_list(GetInt(18)) = cal_nam_fc_text
                        str = String.Concat(str_list)
                    End If
                    ' The extra concrete strength follows the rebar or GFRP block, so it can
                    ' appear for both reinforced and unreinforced type 2 walls.
                    If Wall.UnreinforcedConcMatIndex >= GetInt(1) Then
                        str = str & Decode("", 59488) & CStr(Math.Round(Inp.Concrete(Wall.UnreinforcedConcMatIndex).Fc, GetInt(3))) & FyStr
                    End If
                    If Wall.Diaphragm(GetInt(1)).UseFiberReinforcement Then
                        str = str & Decode("", 59221) & WallStringFiberReinforcement(Wall, Cal)
                    End If
                Else
                    str_list = New String(GetInt(21) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61188)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = cal_nam_rbf_text
                    str_list(GetInt(16)) = Decode("", 61279)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = distance_str
                    str_list(GetInt(20)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    Select Case Wall.PlainConcreteCodeMode
                        ' Both plain-concrete modes produce the same blocks as type 0, including
                        ' the scaled ACI_318_fcTension value.
                        Case 0
                            str_list = New String(GetInt(23) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 59795)
                            str_list(GetInt(3)) = FyStr
                            str_list(GetInt(2)) = Decode("", 62498)
                            str_list(GetInt(15)) = CStr(Math.Round(Wall.FcTP, GetInt(3)))
                            str_list(GetInt(16)) = Decode("", 60278)
                            str_list(GetInt(17)) = FyStr
                            str_list(GetInt(18)) = Decode("", 62118)
                            str_list(GetInt(19)) = FyStr
                            str_list(GetInt(20)) = Decode("", 59821)
                            str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(22)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                        Case GetInt(0)
                            str_list = New String(GetInt(22) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 59106)
                            str_list(GetInt(3)) = GeometryHelpers.ConfigTextTwo
                            str_list(GetInt(2)) = Decode("", 63519)
                            str_list(GetInt(15)) = CStr(Math.Round(GetDouble(111) * ShearDesign.ShearCalculator.ACI_318_fcTension(Wall.Fc, Cal, Nothing), GetInt(3)))
                            str_list(GetInt(16)) = cal_nam_fc_text
                            str_list(GetInt(17)) = Decode("", 60654)
                            str_list(GetInt(18)) = FyStr
                            str_list(GetInt(19)) = Decode("", 59821)
                            str_list(GetInt(20)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(21)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                    End Select
                End If
            Case 3
                ' Unreinforced type 3 walls list the width before the beam section. This is the
                ' only beam block that starts with the width.
                If Not Wall.UseReinforcement Then
                    str_list = New String(GetInt(28) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61188)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Width, GetInt(2)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = distance_str
                    str_list(GetInt(16)) = Decode("", 57614)
                    str_list(GetInt(17)) = Wall.Beam.DES
                    str_list(GetInt(18)) = Decode("", 61415)
                    str_list(GetInt(19)) = XC_str
                    str_list(GetInt(20)) = CStr(Math.Round(Wall.Beam.Sxx, GetInt(3)))
                    str_list(GetInt(21)) = Decode("", 62815)
                    str_list(GetInt(22)) = cal_str
                    str_list(GetInt(23)) = Decode("", 61279)
                    str_list(GetInt(24)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(25)) = Decode("", 62815)
                    str_list(GetInt(26)) = distance_str
                    str_list(GetInt(27)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    str_list = New String(GetInt(23) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60583)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 60822)
                    str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str_list(GetInt(18)) = Decode("", 59392)
                    str_list(GetInt(19)) = FyStr
                    str_list(GetInt(20)) = Decode("", 60478)
                    str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                    str_list(GetInt(22)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                ElseIf Not Wall.UsePlainConcrete Then
                    ' Reinforced type 3 walls always list the top bar position and name. There is
                    ' no user-rebar branch here.
                    str_list = New String(GetInt(25) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61188)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = cal_nam_rbf_text
                    str_list(GetInt(16)) = Decode("", 61415)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 57754)
                    str_list(GetInt(19)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                    str_list(GetInt(20)) = Decode("", 61279)
                    str_list(GetInt(21)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(22)) = Decode("", 62815)
                    str_list(GetInt(23)) = distance_str
                    str_list(GetInt(24)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    If Wall.UseGFRP = False Then
                        str_list = New String(GetInt(23) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 60583)
                        str_list(GetInt(3)) = FyStr
                        str_list(GetInt(2)) = Decode("", 59769)
                        str_list(GetInt(15)) = CStr(Math.Round(Wall.FyRebar, GetInt(3)))
                        str_list(GetInt(16)) = Decode("", 62815)
                        str_list(GetInt(17)) = cal_nam_fc_text
                        str_list(GetInt(18)) = Decode("", 59392)
                        str_list(GetInt(19)) = FyStr
                        str_list(GetInt(20)) = Decode("", 60478)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                        str_list(GetInt(22)) = cal_nam_fc_text
                        str = String.Concat(str_list)
                    Else
                        str_list = New String(GetInt(19) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 60906)
                        str_list(GetInt(3)) = Inp.GFRP_Materials(Wall.GFRPmatIndex).Name
                        str_list(GetInt(2)) = Decode("", 59392)
                        str_list(GetInt(15)) = FyStr
                        str_list(GetInt(16)) = Decode("", 60478)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                        str_list(GetInt(18)) = cal_nam_fc_text
                        str = String.Concat(str_list)
                    End If
                    ' Fiber text applies to reinforced, non-plain type 3 walls only. The
                    ' filler-pile note below applies to all three reinforcement paths.
                    If Wall.Diaphragm(GetInt(1)).UseFiberReinforcement Then
                        str = str & Decode("", 59221) & WallStringFiberReinforcement(Wall, Cal)
                    End If
                Else
                    str_list = New String(GetInt(21) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 61188)
                    str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = cal_nam_rbf_text
                    str_list(GetInt(16)) = Decode("", 61279)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = distance_str
                    str_list(GetInt(20)) = Decode("", 59033)
                    str = String.Concat(str_list)
                    Select Case Wall.PlainConcreteCodeMode
                        Case 0
                            str_list = New String(GetInt(23) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 59795)
                            str_list(GetInt(3)) = FyStr
                            str_list(GetInt(2)) = Decode("", 62498)
                            str_list(GetInt(15)) = CStr(Math.Round(Wall.FcTP, GetInt(3)))
                            str_list(GetInt(16)) = Decode("", 60278)
                            str_list(GetInt(17)) = FyStr
                            str_list(GetInt(18)) = Decode("", 62118)
                            str_list(GetInt(19)) = FyStr
                            str_list(GetInt(20)) = Decode("", 59821)
                            str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(22)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                        Case GetInt(0)
                            str_list = New String(GetInt(22) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 59106)
                            str_list(GetInt(3)) = GeometryHelpers.ConfigTextTwo
                            str_list(GetInt(2)) = Decode("", 63519)
                            str_list(GetInt(15)) = CStr(Math.Round(GetDouble(111) * ShearDesign.ShearCalculator.ACI_318_fcTension(Wall.Fc, Cal, Nothing), GetInt(3)))
                            str_list(GetInt(16)) = cal_nam_fc_text
                            str_list(GetInt(17)) = Decode("", 60654)
                            str_list(GetInt(18)) = FyStr
                            str_list(GetInt(19)) = Decode("", 59821)
                            str_list(GetInt(20)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(21)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                    End Select
                End If
                ' The filler pile size is Secant_EmptyPile_Size when it is marked as different,
                ' and otherwise the wall width. Both are rounded to GetInt(2) digits and followed
                ' by distance_str.
                If Wall.HasFillerPile Then
                    If Wall.Secant_EmptyPile_Different = True Then
                        str = str & Decode("", 59319) & CStr(Math.Round(Wall.Secant_EmptyPile_Size, GetInt(2))) & distance_str
                    Else
                        str = str & Decode("", 59319) & CStr(Math.Round(Wall.Width, GetInt(2))) & distance_str
                    End If
                End If
            Case 4
                ' Type 4 has three bar layouts. User rebars list height and spacing. Two layers
                ' list top and bottom bars from RStop and RSbot. A single layer lists the top bar
                ' only when its Position2 exceeds GetDouble(8), and otherwise adds just the
                ' divider.
                If Not Use_ASIC Then
                    If Wall.Diaphragm(GetInt(1)).UseUserRebars Then
                        str_list = New String(GetInt(21) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 59144)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 59856)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = distance_str
                        str_list(GetInt(20)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    ElseIf Not Wall.Diaphragm(GetInt(1)).UseSingleLayer Then
                        str_list = New String(GetInt(14) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 59144)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 61415)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 59104)
                        str_list(GetInt(19)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                        str_list(GetInt(20)) = Decode("", 61415)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RSbot(GetInt(1)).Position2, GetInt(3)))
                        str_list(GetInt(22)) = Decode("", 63106)
                        str_list(GetInt(23)) = Wall.Diaphragm(GetInt(1)).RSbot(GetInt(1)).Bar.Name
                        str_list(GetInt(24)) = Decode("", 57866)
                        str_list(GetInt(25)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(26)) = Decode("", 62815)
                        str_list(GetInt(27)) = distance_str
                        str_list(GetInt(28)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    Else
                        str_list = New String(GetInt(16) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 59144)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str = String.Concat(str_list)
                        ' The threshold decides whether a single-layer wall mentions its bar at
                        ' all. At or below it, the height is followed only by the divider piece.
                        If Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2 > GetDouble(8) Then
                            str_list = New String(GetInt(17) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 61415)
                            str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                            str_list(GetInt(2)) = Decode("", 63328)
                            str_list(GetInt(15)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                            str_list(GetInt(16)) = Decode("", 59221)
                            str = String.Concat(str_list)
                        Else
                            str += Decode("", 59221)
                        End If
                    End If
                    ' The flange width, flange thickness and web thickness of the diaphragm are
                    ' listed only for the same two class indices that choose the type 4 heading.
                    If Wall.WallTypeClassIndex = GetInt(75) Or Wall.WallTypeClassIndex = GetInt(76) Then
                        str_list = New String(GetInt(25) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 63108)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).FlangeWidth, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 61985)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).FlangeThickness, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = cal_nam_rbf_text
                        str_list(GetInt(20)) = Decode("", 63348)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).WebThickness, GetInt(3)))
                        str_list(GetInt(22)) = Decode("", 62815)
                        str_list(GetInt(23)) = cal_nam_rbf_text
                        str_list(GetInt(24)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    End If
                    ' A non-prestressed wall lists rebar yield and Fc, or the GFRP material name
                    ' and Fc. The GetInt(0) case lists Fc and then the prestress description,
                    ' followed by the divider.
                    Select Case Wall.Diaphragm(GetInt(1)).PrestressType()
                        Case 0
                            If Wall.UseGFRP = False Then
                                str_list = New String(GetInt(23) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 60583)
                                str_list(GetInt(3)) = FyStr
                                str_list(GetInt(2)) = Decode("", 59769)
                                str_list(GetInt(15)) = CStr(Math.Round(Wall.FyRebar, GetInt(3)))
                                str_list(GetInt(16)) = Decode("", 62815)
                                str_list(GetInt(17)) = cal_nam_fc_text
                                str_list(GetInt(18)) = Decode("", 59392)
                                str_list(GetInt(19)) = FyStr
                                str_list(GetInt(20)) = Decode("", 60478)
                                str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                                str_list(GetInt(22)) = cal_nam_fc_text
                                str = String.Concat(str_list)
                            Else
                                str_list = New String(GetInt(19) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 60906)
                                str_list(GetInt(3)) = Inp.GFRP_Materials(Wall.GFRPmatIndex).Name
                                str_list(GetInt(2)) = Decode("", 59392)
                                str_list(GetInt(15)) = FyStr
                                str_list(GetInt(16)) = Decode("", 60478)
                                str_list(GetInt(17)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                                str_list(GetInt(18)) = cal_nam_fc_text
                                str = String.Concat(str_list)
                            End If
                        Case GetInt(0)
                            str_list = New String(GetInt(17) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 60874)
                            str_list(GetInt(3)) = FyStr
                            str_list(GetInt(2)) = Decode("", 60478)
                            str_list(GetInt(15)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(16)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                            str = str & Wall.Diaphragm(GetInt(1)).Prestress.ReturnReinfDescribe(Prj.ProjectInfo) & Decode("", 59221)
                    End Select
                Else
                    ' This branch builds the same blocks as the non-ASIC branch above, statement
                    ' for statement. An edit to one has to be repeated in the other, or type 4
                    ' output will start to depend on Use_ASIC.
                    If Wall.Diaphragm(GetInt(1)).UseUserRebars Then
                        str_list = New String(GetInt(21) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 59144)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 59856)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = distance_str
                        str_list(GetInt(20)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    ElseIf Not Wall.Diaphragm(GetInt(1)).UseSingleLayer Then
                        str_list = New String(GetInt(14) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 59144)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 61415)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 59104)
                        str_list(GetInt(19)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                        str_list(GetInt(20)) = Decode("", 61415)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RSbot(GetInt(1)).Position2, GetInt(3)))
                        str_list(GetInt(22)) = Decode("", 63106)
                        str_list(GetInt(23)) = Wall.Diaphragm(GetInt(1)).RSbot(GetInt(1)).Bar.Name
                        str_list(GetInt(24)) = Decode("", 57866)
                        str_list(GetInt(25)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(26)) = Decode("", 62815)
                        str_list(GetInt(27)) = distance_str
                        str_list(GetInt(28)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    Else
                        str_list = New String(GetInt(16) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 59144)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).Height, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str = String.Concat(str_list)
                        If Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2 > GetDouble(8) Then
                            str_list = New String(GetInt(17) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 61415)
                            str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Position2, GetInt(3)))
                            str_list(GetInt(2)) = Decode("", 63328)
                            str_list(GetInt(15)) = Wall.Diaphragm(GetInt(1)).RStop(GetInt(1)).Bar.Name
                            str_list(GetInt(16)) = Decode("", 59221)
                            str = String.Concat(str_list)
                        Else
                            str += Decode("", 59221)
                        End If
                    End If
                    If Wall.WallTypeClassIndex = GetInt(75) Or Wall.WallTypeClassIndex = GetInt(76) Then
                        str_list = New String(GetInt(25) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 63108)
                        str_list(GetInt(3)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).FlangeWidth, GetInt(3)))
                        str_list(GetInt(2)) = Decode("", 62815)
                        str_list(GetInt(15)) = cal_nam_rbf_text
                        str_list(GetInt(16)) = Decode("", 61985)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).FlangeThickness, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = cal_nam_rbf_text
                        str_list(GetInt(20)) = Decode("", 63348)
                        str_list(GetInt(21)) = CStr(Math.Round(Wall.Diaphragm(GetInt(1)).WebThickness, GetInt(3)))
                        str_list(GetInt(22)) = Decode("", 62815)
                        str_list(GetInt(23)) = cal_nam_rbf_text
                        str_list(GetInt(24)) = Decode("", 59221)
                        str = String.Concat(str_list)
                    End If
                    Select Case Wall.Diaphragm(GetInt(1)).PrestressType()
                        Case 0
                            If Wall.UseGFRP = False Then
                                str_list = New String(GetInt(23) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 60583)
                                str_list(GetInt(3)) = FyStr
                                str_list(GetInt(2)) = Decode("", 59769)
                                str_list(GetInt(15)) = CStr(Math.Round(Wall.FyRebar, GetInt(3)))
                                str_list(GetInt(16)) = Decode("", 62815)
                                str_list(GetInt(17)) = cal_nam_fc_text
                                str_list(GetInt(18)) = Decode("", 59392)
                                str_list(GetInt(19)) = FyStr
                                str_list(GetInt(20)) = Decode("", 60478)
                                str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                                str_list(GetInt(22)) = cal_nam_fc_text
                                str = String.Concat(str_list)
                            Else
                                str_list = New String(GetInt(19) - 1) {}
                                str_list(GetInt(1)) = str
                                str_list(GetInt(0)) = Decode("", 60906)
                                str_list(GetInt(3)) = Inp.GFRP_Materials(Wall.GFRPmatIndex).Name
                                str_list(GetInt(2)) = Decode("", 59392)
                                str_list(GetInt(15)) = FyStr
                                str_list(GetInt(16)) = Decode("", 60478)
                                str_list(GetInt(17)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                                str_list(GetInt(18)) = cal_nam_fc_text
                                str = String.Concat(str_list)
                            End If
                        Case GetInt(0)
                            str_list = New String(GetInt(17) - 1) {}
                            str_list(GetInt(1)) = str
                            str_list(GetInt(0)) = Decode("", 60874)
                            str_list(GetInt(3)) = FyStr
                            str_list(GetInt(2)) = Decode("", 60478)
                            str_list(GetInt(15)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                            str_list(GetInt(16)) = cal_nam_fc_text
                            str = String.Concat(str_list)
                            str = str & Wall.Diaphragm(GetInt(1)).Prestress.ReturnReinfDescribe(Prj.ProjectInfo) & Decode("", 59221)
                    End Select
                End If
                ' The fiber text for type 4 is appended after both Use_ASIC branches, so it is
                ' added either way.
                If Wall.Diaphragm(GetInt(1)).UseFiberReinforcement Then
                    str = str & Decode("", 59221) & WallStringFiberReinforcement(Wall, Cal)
                End If

            Case 5
                ' Type 5 always uses the beam description and the steel-plus-concrete block, with
                ' no reinforcement flags checked.
                str_list = New String(GetInt(24) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 61334)
                str_list(GetInt(3)) = Wall.Beam.DES
                str_list(GetInt(2)) = Decode("", 61415)
                str_list(GetInt(15)) = XC_str
                str_list(GetInt(16)) = CStr(Math.Round(Wall.Beam.Sxx, GetInt(3)))
                str_list(GetInt(17)) = Decode("", 62815)
                str_list(GetInt(18)) = cal_str
                str_list(GetInt(19)) = Decode("", 61279)
                str_list(GetInt(20)) = CStr(Math.Round(Wall.S, GetInt(3)))
                str_list(GetInt(21)) = Decode("", 62815)
                str_list(GetInt(22)) = distance_str
                str_list(GetInt(23)) = Decode("", 59033)
                str = String.Concat(str_list)
                str_list = New String(GetInt(23) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60583)
                str_list(GetInt(3)) = FyStr
                str_list(GetInt(2)) = Decode("", 60822)
                str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                str_list(GetInt(16)) = Decode("", 62815)
                str_list(GetInt(17)) = cal_nam_fc_text
                str_list(GetInt(18)) = Decode("", 59392)
                str_list(GetInt(19)) = FyStr
                str_list(GetInt(20)) = Decode("", 60478)
                str_list(GetInt(21)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                str_list(GetInt(22)) = cal_nam_fc_text
                str = String.Concat(str_list)
            Case 7
                ' Type 7 lists gConc rounded to GetInt(2) digits followed by Pan_str, then FyRebar
                ' and Fc, all in one block.
                str_list = New String(GetInt(27) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 61963)
                str_list(GetInt(3)) = CStr(Math.Round(Wall.gConc, GetInt(2)))
                str_list(GetInt(2)) = Decode("", 62815)
                str_list(GetInt(15)) = Pan_str
                str_list(GetInt(16)) = Decode("", 58465)
                str_list(GetInt(17)) = FyStr
                str_list(GetInt(18)) = Decode("", 59769)
                str_list(GetInt(19)) = CStr(Math.Round(Wall.FyRebar, GetInt(3)))
                str_list(GetInt(20)) = Decode("", 62815)
                str_list(GetInt(21)) = cal_nam_fc_text
                str_list(GetInt(22)) = Decode("", 59392)
                str_list(GetInt(23)) = FyStr
                str_list(GetInt(24)) = Decode("", 59821)
                str_list(GetInt(25)) = CStr(Math.Round(Wall.Fc, GetInt(3)))
                str_list(GetInt(26)) = cal_nam_fc_text
                str = String.Concat(str_list)
            Case 8
                ' A beam of Type 0 picks its first Decode piece by UseDoubleChannel. The ElseIf
                ' covers Beam.Type equal to GetInt(0). Any other beam type adds no section text
                ' but still gets the steel yield block.
                If Wall.Beam.Type = 0 Then
                    If Not Wall.UseDoubleChannel Then
                        str_list = New String(GetInt(21) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 58543)
                        str_list(GetInt(3)) = Wall.Beam.DES
                        str_list(GetInt(2)) = Decode("", 63646)
                        str_list(GetInt(15)) = Wall.Sheet.Designation
                        str_list(GetInt(16)) = Decode("", 63678)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = distance_str
                        str_list(GetInt(20)) = Decode("", 59033)
                        str = String.Concat(str_list)
                    Else
                        str_list = New String(GetInt(21) - 1) {}
                        str_list(GetInt(1)) = str
                        str_list(GetInt(0)) = Decode("", 63622)
                        str_list(GetInt(3)) = Wall.Beam.DES
                        str_list(GetInt(2)) = Decode("", 63646)
                        str_list(GetInt(15)) = Wall.Sheet.Designation
                        str_list(GetInt(16)) = Decode("", 63678)
                        str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                        str_list(GetInt(18)) = Decode("", 62815)
                        str_list(GetInt(19)) = distance_str
                        str_list(GetInt(20)) = Decode("", 59033)
                        str = String.Concat(str_list)
                    End If
                ElseIf Wall.Beam.Type = GetInt(0) Then
                    str_list = New String(GetInt(21) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 63726)
                    str_list(GetInt(3)) = Wall.Beam.DES
                    str_list(GetInt(2)) = Decode("", 63646)
                    str_list(GetInt(15)) = Wall.Sheet.Designation
                    str_list(GetInt(16)) = Decode("", 63678)
                    str_list(GetInt(17)) = CStr(Math.Round(Wall.S, GetInt(3)))
                    str_list(GetInt(18)) = Decode("", 62815)
                    str_list(GetInt(19)) = distance_str
                    str_list(GetInt(20)) = Decode("", 59033)
                    str = String.Concat(str_list)
                End If
                str_list = New String(GetInt(18) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60583)
                str_list(GetInt(3)) = FyStr
                str_list(GetInt(2)) = Decode("", 60822)
                str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                str_list(GetInt(16)) = Decode("", 62815)
                str_list(GetInt(17)) = cal_nam_fc_text
                str = String.Concat(str_list)
            Case 9
                ' Type 9 describes the Primary section of MyBoxSheet using the same layout as an
                ' unflagged type 1 sheet.
                str_list = New String(GetInt(22) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60910)
                str_list(GetInt(3)) = Wall.MyBoxSheet.Primary.Designation
                str_list(GetInt(2)) = Decode("", 61415)
                str_list(GetInt(15)) = XC_str
                str_list(GetInt(16)) = CStr(Math.Round(Wall.MyBoxSheet.Primary.Sxx, GetInt(3)))
                str_list(GetInt(17)) = Decode("", 62815)
                str_list(GetInt(18)) = cal_str
                str_list(GetInt(19)) = Decode("", 57866)
                str_list(GetInt(20)) = distance_str
                str_list(GetInt(21)) = Decode("", 59221)
                str = String.Concat(str_list)
                str_list = New String(GetInt(18) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60583)
                str_list(GetInt(3)) = FyStr
                str_list(GetInt(2)) = Decode("", 63452)
                str_list(GetInt(15)) = CStr(Math.Round(Wall.FySteel, GetInt(3)))
                str_list(GetInt(16)) = Decode("", 62815)
                str_list(GetInt(17)) = cal_nam_fc_text
                str = String.Concat(str_list)
            Case 10
                ' The wall width is multiplied by Cal.Scale and rounded to Cal.Alignment digits.
                ' Math.Round raises ArgumentOutOfRangeException when the digit count is outside 0
                ' to 15.
                str_list = New String(GetInt(17) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 62978)
                str_list(GetInt(3)) = CStr(Math.Round(Wall.Width * Cal.Scale, Cal.Alignment))
                str_list(GetInt(2)) = Decode("", 62815)
                str_list(GetInt(15)) = Cal.Finish
                str_list(GetInt(16)) = Decode("", 59221)
                str = String.Concat(str_list)
                ' Class GetInt(174) lists Fb of the Inp.Steel entry that SteelMatIndex selects.
                ' Every other class is treated as timber and gets a computed bending strength.
                If Wall.WallTypeClassIndex = GetInt(174) Then
                    str_list = New String(GetInt(18) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60583)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 62498)
                    str_list(GetInt(15)) = CStr(Math.Round(Inp.Steel(Wall.SteelMatIndex).Fb, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                Else
                    str_list = New String(GetInt(18) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 60551)
                    str_list(GetInt(3)) = FyStr
                    str_list(GetInt(2)) = Decode("", 57440)
                    str_list(GetInt(15)) = CStr(Math.Round(Inp.StructuralMaterials(Wall.TimberMatIndex).BaseStrength, GetInt(3)))
                    str_list(GetInt(16)) = Decode("", 62815)
                    str_list(GetInt(17)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                    ' A new calculator is made on each call. It is used only for the ReturnFb call
                    ' below.
                    Dim stI As New TimberDesignModule.DesignCalculator
                    ' GFB_Exist depends on the MemberKind of stage wpg of wall waz. That stage
                    ' must exist in Prj even though the section data come from Wall.
                    If Prj.Walls(waz).Stages(wpg).MemberKind = GetInt(0) Then
                        GFB_Exist = CBool(GetInt(0))
                    End If

                    ' ReturnFb gets the scaled width, the timber material, the TimberDesignCodes
                    ' entry indexed by Prj.ConcCodeUlt, GFB_Exist and fixed GetInt-based flags.
                    ' Its result is converted with CDbl and then rounded to GetInt(3) digits.
                    Dim Fb1 As Double = CDbl(stI.ReturnFb(Wall.Width * Cal.Scale, Cal, Inp.StructuralMaterials(Wall.TimberMatIndex), TimberDesignModule.TimberDesignCodes(Prj.ConcCodeUlt), Cal.Scale, GetInt(0), CBool(GetInt(1)), GFB_Exist, CBool(GetInt(0)), GetInt(3), GetInt(1)))
                    str_list = New String(GetInt(16) - 1) {}
                    str_list(GetInt(1)) = str
                    str_list(GetInt(0)) = Decode("", 58413)
                    str_list(GetInt(3)) = CStr(Math.Round(Fb1, GetInt(3)))
                    str_list(GetInt(2)) = Decode("", 62815)
                    str_list(GetInt(15)) = cal_nam_fc_text
                    str = String.Concat(str_list)
                    ' And evaluates both operands, so the design code entry is looked up even when
                    ' GFB_Exist is False. The wet-use text is added only when both are true. The
                    ' factor minus GetDouble(9), times GetDouble(88), is rounded to GetInt(0)
                    ' digits.
                    If GFB_Exist And TimberDesignModule.TimberDesignCodes(Prj.ConcCodeUlt).AppliesWetUse Then
                        str = str & Decode("", 60128) & CStr(Math.Round((TimberDesignModule.TimberDesignCodes(Prj.ConcCodeUlt).WetUseFactor - GetDouble(9)) * GetDouble(88), GetInt(0))) & Decode("", 60282)
                    End If
                End If

            Case 11
                ' Type 11 lists the sheet's Sxx, then the SheetPile yield stress. Mallow is
                ' rounded to Cal.Flags digits and followed by Cal.Packaging and Cal.Panel.
                str_list = New String(GetInt(22) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60910)
                str_list(GetInt(3)) = Wall.Sheet.Designation
                str_list(GetInt(2)) = Decode("", 61415)
                str_list(GetInt(15)) = XC_str
                str_list(GetInt(16)) = CStr(Math.Round(Wall.Sheet.Sxx, GetInt(3)))
                str_list(GetInt(17)) = Decode("", 62815)
                str_list(GetInt(18)) = cal_str
                str_list(GetInt(19)) = Decode("", 57866)
                str_list(GetInt(20)) = distance_str
                str_list(GetInt(21)) = Decode("", 59221)
                str = String.Concat(str_list)
                str_list = New String(GetInt(19) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 62350)
                str_list(GetInt(3)) = FyStr
                str_list(GetInt(2)) = Decode("", 60478)
                str_list(GetInt(15)) = CStr(Math.Round(Wall.SheetPile.YieldStress, GetInt(3)))
                str_list(GetInt(16)) = Decode("", 62815)
                str_list(GetInt(17)) = cal_nam_fc_text
                str_list(GetInt(18)) = Decode("", 59221)
                str = String.Concat(str_list)
                str_list = New String(GetInt(18) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 61287)
                str_list(GetInt(3)) = CStr(Math.Round(Wall.SheetPile.Mallow, Cal.Flags))
                str_list(GetInt(2)) = Decode("", 62815)
                str_list(GetInt(15)) = Cal.Packaging
                str_list(GetInt(16)) = Decode("", 57866)
                str_list(GetInt(17)) = Cal.Panel
                str = String.Concat(str_list)

            Case 12
                ' Type 12 rounds SectionModulusXX to GetInt(2) digits, unlike the other sections,
                ' which use GetInt(3).
                str_list = New String(GetInt(22) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 60910)
                str_list(GetInt(3)) = Wall.CorrugatedSheet.Name
                str_list(GetInt(2)) = Decode("", 61415)
                str_list(GetInt(15)) = XC_str
                str_list(GetInt(16)) = CStr(Math.Round(Wall.CorrugatedSheet.SectionModulusXX, GetInt(2)))
                str_list(GetInt(17)) = Decode("", 62815)
                str_list(GetInt(18)) = cal_str
                str_list(GetInt(19)) = Decode("", 57866)
                str_list(GetInt(20)) = distance_str
                str_list(GetInt(21)) = Decode("", 59221)
                str = String.Concat(str_list)
                str_list = New String(GetInt(19) - 1) {}
                str_list(GetInt(1)) = str
                str_list(GetInt(0)) = Decode("", 63386)
                str_list(GetInt(3)) = FyStr
                str_list(GetInt(2)) = Decode("", 60478)
                str_list(GetInt(15)) = CStr(Math.Round(Wall.CorrugatedSheet.FySkin, GetInt(3)))
                str_list(GetInt(16)) = Decode("", 62815)
                str_list(GetInt(17)) = cal_nam_fc_text
                str_list(GetInt(18)) = Decode("", 59221)
                str = String.Concat(str_list)
                ' In Visual Basic, Nothing compares equal to "", so a bolt with no name set adds
                ' no bolt text.
                If Wall.CorrugatedSheet.MyBolt.Name <> "" Then
                    str = str & Decode("", 63180) & Wall.CorrugatedSheet.MyBolt.Name
                End If

        End Select
        Dim ActiveSupports As Integer
        Dim cal_string3 As String = ""
        ' Support text is built only when both AnchorCapacity and Prj.UseConventional are true.
        ' Otherwise cal_string is just the divider piece.
        If AnchorCapacity And Prj.UseConventional Then
            ' Any exception from GetActiveSupportsOnWall becomes -1. That value then goes through
            ' the same count comparisons as a real result instead of stopping the report.
            Try
                ActiveSupports = SoilSpringSetup.GetActiveSupportsOnWall(waz, wpg, Prj.Supports2, ActiveSupportIndices)
            Catch ex As Exception
                ActiveSupports = -1
            End Try
            ' Below GetInt(1) supports the text depends on FreeEarth. A free-earth stage can add
            ' the surcharge magnitude, rounded to GetInt(0) digits, and a curved-strut note. Any
            ' other stage appends one fixed piece.
            If ActiveSupports < GetInt(1) Then
                cal_string = Decode("", 58906)
                If Prj.Walls(waz).Stages(wpg).FreeEarth Then
                    If Prj.Walls(waz).Stages(wpg).SurchargeLoad.Enabled Then
                        cal_string3 = Decode("", 62059) & CStr(Math.Round(Prj.Walls(waz).Stages(wpg).SurchargeLoad.Magnitude, GetInt(0))) & Decode("", 62192)
                    End If
                    Dim added_load_fr_wall As String = ""
                    If Prj.Walls(waz).Stages(wpg).CurveStrut Then
                        added_load_fr_wall = Decode("", 60240)
                    End If
                    str_list = New String(GetInt(16) - 1) {}
                    str_list(GetInt(1)) = cal_string
                    str_list(GetInt(0)) = Decode("", 61439)
                    str_list(GetInt(3)) = cal_string3
                    str_list(GetInt(2)) = added_load_fr_wall
                    str_list(GetInt(15)) = Decode("", 59221)
                    cal_string = String.Concat(str_list)
                Else
                    cal_string += Decode("", 62123)
                End If
            Else
                ' Above GetInt(1) supports, Multi_DistributeF selects one of two sets of texts
                ' keyed by DistributionType 0 to 4. Type 4 gives the same text in both sets, and
                ' other values add nothing.
                If ActiveSupports > GetInt(1) Then
                    cal_string = Decode("", 58741)
                    If Prj.Walls(waz).Stages(wpg).Multi_DistributeF = False Then
                        Select Case Prj.Walls(waz).Stages(wpg).DistributionType
                            Case 0
                                cal_string += Decode("", 59984)
                            Case 1
                                cal_string += Decode("", 63085)
                            Case 2
                                cal_string += Decode("", 62625)
                            Case 3
                                cal_string += Decode("", 58737)
                            Case 4
                                cal_string += Decode("", 60803)
                        End Select
                    Else
                        Select Case Prj.Walls(waz).Stages(wpg).DistributionType
                            Case 0
                                cal_string += Decode("", 58379)
                            Case 1
                                cal_string += Decode("", 60207)
                            Case 2
                                cal_string += Decode("", 58219)
                            Case 3
                                cal_string += Decode("", 58004)
                            Case 4
                                cal_string += Decode("", 60803)
                        End Select

                    End If
                End If
                ' A count of exactly 0 replaces whatever was built above with a single fixed text.
                If ActiveSupports = 0 Then cal_string = Decode("", 62475)
                ' The surcharge note here is added only when the count equals GetInt(1). Its
                ' lead-in Decode piece differs from the free-earth case.
                If Prj.Walls(waz).Stages(wpg).SurchargeLoad.Enabled And ActiveSupports = GetInt(1) Then
                    cal_string3 = Decode("", 57459) & CStr(Math.Round(Prj.Walls(waz).Stages(wpg).SurchargeLoad.Magnitude, GetInt(0))) & Decode("", 62192)
                End If
                cal_string = cal_string & cal_string3 & Decode("", 59221)
            End If
            ' Putting the divider in front keeps the support text separate from the section text
            ' it follows in the final join.
            cal_string = Decode("", 59221) & cal_string
        Else
            cal_string = Decode("", 59221)
        End If
        Dim cal_W_string As String = ""
        Dim cal_string3_W As String = ""
        ' Both flags start at CBool(GetInt(1)) and switch to CBool(GetInt(0)) when the stage uses
        ' wall FRP or FRA. bWallFra switches only for FRA. GenerateWallStringWallFriction runs
        ' only while bWallFr is True.
        Dim bWallFr As Boolean = CBool(GetInt(1))
        Dim bWallFra As Boolean = CBool(GetInt(1))
        If Prj.Walls(waz).Stages(wpg).UseWallFRP Or Prj.Walls(waz).Stages(wpg).UseWallFRA Then
            bWallFr = CBool(GetInt(0))
            If Prj.Walls(waz).Stages(wpg).UseWallFRA Then bWallFra = CBool(GetInt(0))
        End If
        If bWallFr = True Then
            ' An explicit Unit takes precedence over the project wall's MyWall for the friction
            ' text. cal_W_string and cal_string3_W are passed to GenerateWallStringWallFriction,
            ' and whatever they hold afterwards is joined at the end.
            If Unit IsNot Nothing Then
                GenerateWallStringWallFriction(Unit, cal_W_string, bWallFra, cal_string3_W)
            Else
                GenerateWallStringWallFriction(Prj.Walls(waz).MyWall, cal_W_string, bWallFra, cal_string3_W)
            End If
        End If
        Dim cal_ELpass1 As String = ""
        ' The passive elevation note reads the project wall's MyWall and Prj.ProjectInfo.Panel,
        ' not the Wall and Cal arguments. ELpass is rounded to GetInt(2) digits.
        If Prj.Walls(waz).MyWall.UseElPass Then
            cal_ELpass1 = Decode("", 61365) & CStr(Math.Round(Prj.Walls(waz).MyWall.ELpass, GetInt(2))) & Prj.ProjectInfo.Panel & Decode("", 59221)
        End If
        ' The final join places CalName, the section text, the support text, the two friction
        ' parts and the elevation note by their GetInt indices. A part that is still empty adds
        ' nothing.
        str_list = New String(GetInt(17) - 1) {}
        str_list(GetInt(1)) = CalName
        str_list(GetInt(0)) = str
        str_list(GetInt(3)) = cal_string
        str_list(GetInt(2)) = cal_W_string
        str_list(GetInt(15)) = cal_string3_W
        str_list(GetInt(16)) = cal_ELpass1
        Return String.Concat(str_list)

    End Function

#End Region

End Module
