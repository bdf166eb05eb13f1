Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Builds the text for one wall in three parts. EqString1 holds a heading chosen by WallType,
    ''' followed by section and material values. EqString2 describes the supports of the given wall
    ''' and stage. AtRestText and UltraAtRestText add the friction lines. No ByRef argument is
    ''' assigned here, so callers see no change to the wall, the labels or the model. Every label
    ''' comes from TextDecoder.Decode, and each number is rounded with Math.Round before it is
    ''' concatenated.
    ''' </summary>
    Public Function RETURN_WallStringDXF(ByRef Wall_i As WallDesign.Wall, ByRef WallName As String, ByRef UnitsIndex As Integer, ByRef DynLabel As ProjectInfoHelper.ProjectInfo2, ByRef UseDynFormatDXF As Boolean, ByRef SupDimInfo As DesignSection, ByRef theSheetIndex As Integer, ByRef theStageIndex As Integer, ByRef WantLineDescriptor As Boolean, ByRef theMaterials As CountryLookup.ProjectModel) As String


        'Append WALL Text
        'get wall mat strings depending on UnitsFormatDyn and UDC


        Dim UseSizeStandard As Boolean


        Dim EqString1 As String = ""
        Dim theWallText As String = ""

        Dim EqString2 As String = ""
        ' Default unit labels for the material lines. When UnitsIndex is 2 or more, the lines
        ' below replace UDCText and FcUDCText with DynLabel.Solvent and DynLabel.Finish. With
        ' UnitsIndex 0 or 1 these decoded defaults are what appear in the text.
        Dim UDCText As String = TextDecoder.Decode("", 58674)


        Dim FcUDCText As String = TextDecoder.Decode("", 60364)

        ' sSize is placed before each strength value in the material lines. Only the first entry
        ' of theMaterials.DesignSections decides which of the two decoded variants is used.
        Dim sSize As String = TextDecoder.Decode("", 62850)

        ' Any SizeStandard other than 1 selects the alternative text. A value of exactly 1 keeps
        ' the default set just above.
        If theMaterials.DesignSections(0).SizeStandard <> 1 Then
            UseSizeStandard = True
        End If


        If UseSizeStandard = True Then
            sSize = TextDecoder.Decode("", 60812)
        End If

        If UnitsIndex >= 2 Then
            UDCText = DynLabel.Solvent
            FcUDCText = DynLabel.Finish
        End If

        ' This first pass over WallType only chooses the heading. A WallType outside 0–8 leaves
        ' EqString1 empty here and also matches no case in the second pass, so the result then
        ' starts with the bare separator. When WantLineDescriptor is True, types 0, 1, 4, 5 and 7
        ' switch to an alternative heading. Types 2, 3, 6 and 8 have no such variant.
        Select Case Wall_i.WallType

            Case 0

                EqString1 = TextDecoder.Decode("", 63289)
                If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 60740)

                ' For type 0, reinforced or plain-concrete walls extend the heading. Plain
                ' concrete wins when both flags are set, because the inner test checks
                ' UsePlainConcrete. Without WantLineDescriptor the suffix is appended to the
                ' heading. With it, the suffix text replaces the descriptor heading outright.
                If Wall_i.UseReinforcement = True Or Wall_i.UsePlainConcrete = True Then
                    If WantLineDescriptor = False Then
                        If Wall_i.UsePlainConcrete = False Then
                            EqString1 = EqString1 & TextDecoder.Decode("", 61389)
                        Else
                            EqString1 = EqString1 & TextDecoder.Decode("", 61897)
                        End If
                    Else
                        If Wall_i.UsePlainConcrete = False Then
                            EqString1 = TextDecoder.Decode("", 57869)
                        Else
                            EqString1 = TextDecoder.Decode("", 60871)
                        End If
                    End If
                End If
            Case 1

                EqString1 = TextDecoder.Decode("", 61456)
                If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 58065)

            Case 2
                EqString1 = TextDecoder.Decode("", 63250)
                ' Type 2 makes the same reinforced/plain choice as type 0, but uses its own suffix
                ' texts and has no descriptor variant.
                If Wall_i.UseReinforcement = True Or Wall_i.UsePlainConcrete Then
                    If Wall_i.UsePlainConcrete = False Then
                        EqString1 = EqString1 & TextDecoder.Decode("", 60204)
                    Else
                        EqString1 = EqString1 & TextDecoder.Decode("", 63712)
                    End If
                End If

            Case 3
                EqString1 = TextDecoder.Decode("", 61107)
                ' Type 3 reuses exactly the suffix texts of type 0's non-descriptor branch.
                If Wall_i.UseReinforcement = True Or Wall_i.UsePlainConcrete Then
                    If Wall_i.UsePlainConcrete = False Then
                        EqString1 = EqString1 & TextDecoder.Decode("", 61389)
                    Else
                        EqString1 = EqString1 & TextDecoder.Decode("", 61897)
                    End If
                End If

            Case 4
                EqString1 = TextDecoder.Decode("", 62056)
                If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 57810)
                ' The class indices returned by BinaryResources.GetInt(75) and GetInt(76) both
                ' switch type 4 to the same heading pair. The two tests have the same outcome, so
                ' matching either one gives identical text.
                If Wall_i.WallTypeClassIndex = BinaryResources.GetInt(75) Then
                    EqString1 = TextDecoder.Decode("", 59141)
                    If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 63568)

                End If
                If Wall_i.WallTypeClassIndex = BinaryResources.GetInt(76) Then
                    EqString1 = TextDecoder.Decode("", 59141)
                    If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 63568)
                End If

            Case 5
                EqString1 = TextDecoder.Decode("", 61593)
                If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 62876)

            ' Type 6 gets a heading only. The second Select has no case 6, so no values follow it.
            Case 6
                EqString1 = TextDecoder.Decode("", 63096)
            Case 7
                EqString1 = TextDecoder.Decode("", 62238)
                If WantLineDescriptor Then EqString1 = TextDecoder.Decode("", 60943)
            Case 8

                EqString1 = TextDecoder.Decode("", 62570)
        End Select

        ' Spacing labels, plus the unit label used with gConc. As with UDCText, DynLabel's
        ' Pattern, Panel and Sealant replace these decoded defaults when UnitsIndex is 2 or more.
        Dim DesiURText As String = TextDecoder.Decode("", 62225)
        Dim DesiLRText As String = TextDecoder.Decode("", 61282)
        Dim sVUDCText As String = TextDecoder.Decode("", 62722)

        ' UDCText is reset to its default here and then set again from DynLabel.Solvent under the
        ' same UnitsIndex test. Its final value therefore matches the one assigned near the top of
        ' the method.
        UDCText = TextDecoder.Decode("", 58674)

        If UnitsIndex >= 2 Then
            DesiURText = DynLabel.Pattern
            DesiLRText = DynLabel.Panel
            UDCText = DynLabel.Solvent
            sVUDCText = DynLabel.Sealant
        End If


        ' This fragment closes the heading. The same fragment closes most of the data lines below,
        ' and it also prefixes EqString2 in both support branches.
        EqString1 = EqString1 & TextDecoder.Decode("", 62649)


        ' slashText sits between a section designation and its Sxx value. A
        ' UnitConversions.StageCount of exactly 1 selects the other decoded variant; any other
        ' count keeps this one.
        Dim slashText As String = TextDecoder.Decode("", 58258)

        If UnitConversions.StageCount = 1 Then
            slashText = TextDecoder.Decode("", 58690)
        End If

        ' This second pass over WallType appends the values. Math.Round(x, 2) keeps two decimals
        ' using .NET's default to-even midpoint rule, so an Sxx of 123.456 prints as 123.46 and an
        ' Fy of 344.738 as 344.74.
        Select Case Wall_i.WallType
            Case 0

                ' Unreinforced type 0 walls are described by their steel beam. The text gives the
                ' designation, then Sxx with DesiURText, then spacing S with DesiLRText, then the
                ' steel yield strength FySteel with UDCText.
                If Wall_i.UseReinforcement = False Then
                    EqString1 = EqString1 & TextDecoder.Decode("", 57855) & Wall_i.Beam.DES & TextDecoder.Decode("", 58398) & slashText & Math.Round(Wall_i.Beam.Sxx, 2) & TextDecoder.Decode("", 61057) & DesiURText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)

                    'steel yield
                    EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60543) & Math.Round(Wall_i.FySteel, 2) & TextDecoder.Decode("", 61057) & UDCText

                Else
                    ' Reinforced walls read Diaphragm(0) and its first top bar RStop(0). There is
                    ' no Try around these lines, so a wall with an empty Diaphragm or RStop array
                    ' makes this call throw to the caller.
                    If Wall_i.UsePlainConcrete = False Then

                        EqString1 = EqString1 & TextDecoder.Decode("", 61941) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RStop(0).Position2, 2) & TextDecoder.Decode("", 57912) & Wall_i.Diaphragm(0).RStop(0).Bar.Name & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)

                        'rebar yield and conc
                        EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60763) & Math.Round(Wall_i.FyRebar, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                    Else

                        ' The plain-concrete layout omits the bar position and bar name. It prints
                        ' both FcTP and Fc instead of a rebar yield strength.
                        EqString1 = EqString1 & TextDecoder.Decode("", 61941) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                        'Conc
                        EqString1 = EqString1 & TextDecoder.Decode("", 63689) & sSize & TextDecoder.Decode("", 59867) & Math.Round(Wall_i.FcTP, 2) & TextDecoder.Decode("", 58731) & sSize & TextDecoder.Decode("", 61288) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                    End If

                End If

                '**************************************************************************************************
            Case 1
                ' Type 1 is described by its sheet section. Unlike the beam lines, it prints no
                ' spacing value, only the DesiLRText label between two fragments.
                EqString1 = EqString1 & TextDecoder.Decode("", 61628) & Wall_i.Sheet.Designation & TextDecoder.Decode("", 58398) & slashText & Math.Round(Wall_i.Sheet.Sxx, 2) & TextDecoder.Decode("", 61057) & DesiURText & TextDecoder.Decode("", 60731) & DesiLRText & TextDecoder.Decode("", 62649)

                'steel yield

                EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 59053) & Math.Round(Wall_i.FySteel, 2) & TextDecoder.Decode("", 61057) & UDCText
                '**************************************************************************************************
            Case 2

                If Wall_i.UseReinforcement = False Then
                    EqString1 = EqString1 & TextDecoder.Decode("", 57855) & Wall_i.Beam.DES & TextDecoder.Decode("", 58398) & slashText & Math.Round(Wall_i.Beam.Sxx, 2) & TextDecoder.Decode("", 61057) & DesiURText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                    'steel yield and conc
                    EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60543) & Math.Round(Wall_i.FySteel, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText
                    'unreinforced conc
                    If Wall_i.UnreinforcedConcMatIndex >= 0 Then

                        ' The extra concrete strength is added only when UnreinforcedConcMatIndex
                        ' is 0 or more, reading theMaterials.Concrete at that index. An index of
                        ' -1 or any other negative value skips it. The value is followed by sSize
                        ' rather than a unit label.
                        EqString1 = EqString1 & TextDecoder.Decode("", 61821) & Math.Round(theMaterials.Concrete(Wall_i.UnreinforcedConcMatIndex).Fc, 2) & sSize

                    End If
                Else
                    If Wall_i.UsePlainConcrete = False Then

                        EqString1 = EqString1 & TextDecoder.Decode("", 61941) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RStop(0).Position2, 2) & TextDecoder.Decode("", 57912) & Wall_i.Diaphragm(0).RStop(0).Bar.Name & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                        'rebar yield and conc
                        EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60763) & Math.Round(Wall_i.FyRebar, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                        ' Reinforced type 2 walls that are not plain concrete get the same extra
                        ' concrete strength. The plain-concrete branch below does not add it.
                        If Wall_i.UnreinforcedConcMatIndex >= 0 Then

                            EqString1 = EqString1 & TextDecoder.Decode("", 61821) & Math.Round(theMaterials.Concrete(Wall_i.UnreinforcedConcMatIndex).Fc, 2) & sSize

                        End If


                    Else

                        EqString1 = EqString1 & TextDecoder.Decode("", 61941) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                        'Conc
                        EqString1 = EqString1 & TextDecoder.Decode("", 63689) & sSize & TextDecoder.Decode("", 59867) & Math.Round(Wall_i.FcTP, 2) & TextDecoder.Decode("", 58731) & sSize & TextDecoder.Decode("", 61288) & sSize & TextDecoder.Decode("", 61443) & Math.Round(Wall_i.Fc, 2) & UDCText

                    End If
                End If
                '*****************************************************************************************
            Case 3

                ' Type 3 follows type 0's layout, except that the steel line also carries Fc. It
                ' has no unreinforced-concrete extra.
                If Wall_i.UseReinforcement = False Then
                    EqString1 = EqString1 & TextDecoder.Decode("", 57855) & Wall_i.Beam.DES & TextDecoder.Decode("", 58398) & slashText & Math.Round(Wall_i.Beam.Sxx, 2) & TextDecoder.Decode("", 61057) & DesiURText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                    'steel yield and conc
                    EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60543) & Math.Round(Wall_i.FySteel, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 61443) & Math.Round(Wall_i.Fc, 2) & UDCText

                Else
                    If Wall_i.UsePlainConcrete = False Then

                        EqString1 = EqString1 & TextDecoder.Decode("", 61941) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RStop(0).Position2, 2) & TextDecoder.Decode("", 57912) & Wall_i.Diaphragm(0).RStop(0).Bar.Name & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                        'rebar yield and conc
                        EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60763) & Math.Round(Wall_i.FyRebar, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                    Else

                        EqString1 = EqString1 & TextDecoder.Decode("", 61941) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                        'Conc
                        EqString1 = EqString1 & TextDecoder.Decode("", 63689) & sSize & TextDecoder.Decode("", 59867) & Math.Round(Wall_i.FcTP, 2) & TextDecoder.Decode("", 58731) & sSize & TextDecoder.Decode("", 61288) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                    End If
                End If

                '********************************************************************************************
            Case 4
                ' Both branches print the diaphragm height, the first top bar RStop(0) and the
                ' first bottom bar RSbot(0) with their positions, and then the spacing. They
                ' differ only in the fragments around the bar names, chosen by WantLineDescriptor.
                ' Both bar arrays need at least one entry.
                If WantLineDescriptor = False Then
                    EqString1 = EqString1 & TextDecoder.Decode("", 59257) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RStop(0).Position2, 2) & TextDecoder.Decode("", 59993) & Wall_i.Diaphragm(0).RStop(0).Bar.Name & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RSbot(0).Position2, 2) & TextDecoder.Decode("", 61449) & Wall_i.Diaphragm(0).RSbot(0).Bar.Name & TextDecoder.Decode("", 60731) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62649)

                    ' Walls with the same two class indices that changed the heading also get
                    ' flange width, flange thickness and web thickness, each followed by
                    ' FcUDCText.
                    If Wall_i.WallTypeClassIndex = BinaryResources.GetInt(75) Or Wall_i.WallTypeClassIndex = BinaryResources.GetInt(76) Then
                        EqString1 = EqString1 & TextDecoder.Decode("", 60678) & Math.Round(Wall_i.Diaphragm(0).FlangeWidth, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 57508) & Math.Round(Wall_i.Diaphragm(0).FlangeThickness, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 62159) & Math.Round(Wall_i.Diaphragm(0).WebThickness, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 62649)
                    End If

                    'rebar yield and conc
                    EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60763) & Math.Round(Wall_i.FyRebar, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                Else
                    EqString1 = EqString1 & TextDecoder.Decode("", 59257) & Math.Round(Wall_i.Diaphragm(0).Height, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RStop(0).Position2, 2) & TextDecoder.Decode("", 57940) & Wall_i.Diaphragm(0).RStop(0).Bar.Name & TextDecoder.Decode("", 58398) & Math.Round(Wall_i.Diaphragm(0).RSbot(0).Position2, 2) & TextDecoder.Decode("", 63256) & Wall_i.Diaphragm(0).RSbot(0).Bar.Name & TextDecoder.Decode("", 60731) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62649)

                    If Wall_i.WallTypeClassIndex = BinaryResources.GetInt(75) Or Wall_i.WallTypeClassIndex = BinaryResources.GetInt(76) Then
                        EqString1 = EqString1 & TextDecoder.Decode("", 60678) & Math.Round(Wall_i.Diaphragm(0).FlangeWidth, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 57508) & Math.Round(Wall_i.Diaphragm(0).FlangeThickness, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 62159) & Math.Round(Wall_i.Diaphragm(0).WebThickness, 2) & TextDecoder.Decode("", 61057) & FcUDCText & TextDecoder.Decode("", 62649)
                    End If

                    'rebar yield and conc
                    EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60763) & Math.Round(Wall_i.FyRebar, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText

                End If

            Case 5
                ' Type 5 has no reinforcement variants. It always prints the beam section and
                ' spacing, then steel yield together with concrete strength.
                EqString1 = EqString1 & TextDecoder.Decode("", 57855) & Wall_i.Beam.DES & TextDecoder.Decode("", 58398) & slashText & Math.Round(Wall_i.Beam.Sxx, 2) & TextDecoder.Decode("", 61057) & DesiURText & TextDecoder.Decode("", 63697) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                'steel yield and conc
                EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60543) & Math.Round(Wall_i.FySteel, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 59229) & Math.Round(Wall_i.Fc, 2) & UDCText
                '**************************************************************************************************
            Case 7 'BT Gravity
                ' Gravity walls print the concrete unit weight rounded to three places, followed
                ' by sVUDCText, then rebar yield and Fc. For example, a gConc of 23.5617 prints as
                ' 23.562.
                EqString1 = EqString1 & TextDecoder.Decode("", 61090) & Math.Round(Wall_i.gConc, 3) & TextDecoder.Decode("", 61057) & sVUDCText & TextDecoder.Decode("", 59388) & sSize & TextDecoder.Decode("", 60763) & Math.Round(Wall_i.FyRebar, 2) & TextDecoder.Decode("", 61057) & UDCText & TextDecoder.Decode("", 62495) & sSize & TextDecoder.Decode("", 61443) & Math.Round(Wall_i.Fc, 2) & UDCText
            Case 8
                ' Beam.Type 0 picks single or double channel text according to UseDoubleChannel,
                ' and type 1 has its own text. Any other Beam.Type adds no section line, but the
                ' steel yield line below is still appended for every type 8 wall.
                If Wall_i.Beam.Type = 0 Then
                    If Not Wall_i.UseDoubleChannel Then

                        EqString1 = EqString1 & TextDecoder.Decode("", 63087) & Wall_i.Beam.DES & TextDecoder.Decode("", 58718) & Wall_i.Sheet.Designation & TextDecoder.Decode("", 61745) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                    Else
                        'double beams
                        EqString1 = EqString1 & TextDecoder.Decode("", 59435) & Wall_i.Beam.DES & TextDecoder.Decode("", 58718) & Wall_i.Sheet.Designation & TextDecoder.Decode("", 61745) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                    End If
                Else
                    If Wall_i.Beam.Type = 1 Then

                        EqString1 = EqString1 & TextDecoder.Decode("", 57545) & Wall_i.Beam.DES & TextDecoder.Decode("", 58718) & Wall_i.Sheet.Designation & TextDecoder.Decode("", 61745) & Math.Round(Wall_i.S, 2) & TextDecoder.Decode("", 61057) & DesiLRText & TextDecoder.Decode("", 62927)
                    End If
                End If
                'steel yield
                EqString1 = EqString1 & TextDecoder.Decode("", 63674) & sSize & TextDecoder.Decode("", 60543) & Math.Round(Wall_i.FySteel, 2) & TextDecoder.Decode("", 61057) & UDCText

        End Select

        'Append strut string and Append Multi-strutname
        Dim LatText As String = ""

        ' Support text is built only when both UseDynFormatDXF and SupDimInfo.UseConventional are
        ' True. Otherwise EqString2 is just the separator.
        If UseDynFormatDXF = True And SupDimInfo.UseConventional Then

            Dim ActiveSupportIndex As Integer
            Dim MultiSupportIndex() As Integer

            Try
                ' GetActiveSupportsOnWall receives theStageIndex and theSheetIndex in that order,
                ' and it fills MultiSupportIndex. Any exception is treated as -1, which is the
                ' same as having no active support. In the code below, theStageIndex indexes
                ' SupDimInfo.Walls and theSheetIndex indexes that wall's Stages.
                ActiveSupportIndex = SoilSpringSetup.GetActiveSupportsOnWall(theStageIndex, theSheetIndex, SupDimInfo.Supports2, MultiSupportIndex)

            Catch ex As Exception
                ActiveSupportIndex = -1
            End Try

            ' With no active support, the text depends on FreeEarth. A free-earth stage gets the
            ' lateral force when LateralForce.Enabled is set, rounded to one place (12.34 prints
            ' as 12.3). It also gets an optional ending when ShowEnding is set. A stage that is
            ' not free-earth gets one fixed decoded line.
            If ActiveSupportIndex < 0 Then

                EqString2 = TextDecoder.Decode("", 63298)


                If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).FreeEarth = True Then
                    If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).LateralForce.Enabled Then
                        LatText = TextDecoder.Decode("", 61965) & Math.Round(SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).LateralForce.Value, 1) & TextDecoder.Decode("", 60023)
                    End If
                    Dim Ending As String = ""
                    If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).ShowEnding Then Ending = TextDecoder.Decode("", 63487)
                    EqString2 = EqString2 & TextDecoder.Decode("", 63110) & LatText & Ending & TextDecoder.Decode("", 62649)
                Else
                    'return free aadded to equation2
                    EqString2 = EqString2 & TextDecoder.Decode("", 62931)
                End If
            Else

                ' A positive result picks a heading and then a text for DistributionMode 0–4.
                ' There is one table for Multi_DistributeF False and another for True. Mode 4 maps
                ' to the same text in both tables, and any other mode adds nothing.
                If ActiveSupportIndex > 0 Then
                    EqString2 = TextDecoder.Decode("", 61237)

                    If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).Multi_DistributeF = False Then

                        Select Case SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).DistributionMode

                            Case 0
                                EqString2 = EqString2 & TextDecoder.Decode("", 62299)
                            Case 1
                                EqString2 = EqString2 & TextDecoder.Decode("", 62740)
                            Case 2
                                EqString2 = EqString2 & TextDecoder.Decode("", 58826)
                            Case 3
                                EqString2 = EqString2 & TextDecoder.Decode("", 63088)
                            Case 4
                                EqString2 = EqString2 & TextDecoder.Decode("", 62284)
                        End Select
                    Else

                        Select Case SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).DistributionMode

                            Case 0
                                EqString2 = EqString2 & TextDecoder.Decode("", 59911)
                            Case 1
                                EqString2 = EqString2 & TextDecoder.Decode("", 58707)
                            Case 2
                                EqString2 = EqString2 & TextDecoder.Decode("", 59776)
                            Case 3
                                EqString2 = EqString2 & TextDecoder.Decode("", 61905)
                            Case 4
                                EqString2 = EqString2 & TextDecoder.Decode("", 62284)
                        End Select

                    End If

                End If
                ' A result of exactly 0 replaces EqString2 with its own heading. Only in this case
                ' is the lateral force appended.
                If ActiveSupportIndex = 0 Then
                    EqString2 = TextDecoder.Decode("", 58720)
                End If


                If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).LateralForce.Enabled And ActiveSupportIndex = 0 Then
                    LatText = TextDecoder.Decode("", 60753) & Math.Round(SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).LateralForce.Value, 1) & TextDecoder.Decode("", 60023)
                End If

                EqString2 = EqString2 & LatText & TextDecoder.Decode("", 62649)
            End If

            ' Prefixing the separator keeps it between EqString1 and the support text, whichever
            ' branch built that text.
            EqString2 = TextDecoder.Decode("", 62649) & EqString2
        Else

            EqString2 = TextDecoder.Decode("", 62649)

        End If


        Dim IsDynamic As Boolean
        Dim AtRestText As String = ""
        Dim UltraAtRestText As String = ""

        IsDynamic = False

        Dim oAtRestD As Boolean

        oAtRestD = False


        ' This block runs whether or not support text was built, so
        ' SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex) must exist on every call. Either
        ' UseWallFRP or UseWallFRA enables the first friction line. Only UseWallFRA can enable the
        ' second.
        If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).UseWallFRP Or SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).UseWallFRA Then
            IsDynamic = True
            If SupDimInfo.Walls(theStageIndex).Stages(theSheetIndex).UseWallFRA = True Then
                oAtRestD = True
            End If

        End If

        If IsDynamic = True Then
            ' DFrictionType 0 prints fixed text. Type 1 prints DFRP rounded to three places,
            ' followed by GeometryHelpers.ConfigTextTwo. Type 2 prints DFR. Any other value leaves
            ' AtRestText empty.
            Select Case SupDimInfo.Walls(theStageIndex).MyWall.DFrictionType

                Case 0
                    AtRestText = TextDecoder.Decode("", 61455) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62779)
                Case 1

                    AtRestText = TextDecoder.Decode("", 61455) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59229) & Math.Round(SupDimInfo.Walls(theStageIndex).MyWall.DFRP, 3) & TextDecoder.Decode("", 58093) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62649)
                Case 2
                    AtRestText = TextDecoder.Decode("", 61455) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59229) & Math.Round(SupDimInfo.Walls(theStageIndex).MyWall.DFR, 3) & TextDecoder.Decode("", 62964)
            End Select

            ' The second line needs both OptUseDifferentActiveDelta and UseWallFRA. It uses DFR_AP
            ' or DFR_A in place of DFRP or DFR, with the same DFrictionType mapping.
            If SupDimInfo.Walls(theStageIndex).MyWall.OptUseDifferentActiveDelta = True And oAtRestD = True Then
                Select Case SupDimInfo.Walls(theStageIndex).MyWall.DFrictionType

                    Case 0
                        UltraAtRestText = TextDecoder.Decode("", 61455) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59895)
                    Case 1
                        UltraAtRestText = TextDecoder.Decode("", 61455) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59737) & Math.Round(SupDimInfo.Walls(theStageIndex).MyWall.DFR_AP, 3) & TextDecoder.Decode("", 58093) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62649)
                    Case 2
                        UltraAtRestText = TextDecoder.Decode("", 61455) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59737) & Math.Round(SupDimInfo.Walls(theStageIndex).MyWall.DFR_A, 3) & TextDecoder.Decode("", 63112)
                End Select
            End If

        End If

        ' The parts are joined in a fixed order: theWallText, EqString1, EqString2, then the two
        ' friction texts. Any of these parts may be empty.
        RETURN_WallStringDXF = theWallText & EqString1 & EqString2 & AtRestText & UltraAtRestText


    End Function

End Module
