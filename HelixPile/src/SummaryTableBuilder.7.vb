Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Builds one text line for wall n0: a heading chosen by WallType and IsTrussLevel, a fixed
    ''' joining text, then the section and material values for that type, each rounded and followed
    ''' by a unit label. All literal text comes from TextDecoder and all counts and indices from
    ''' BinaryResources. The unit labels are replaced by the _language fields when k reaches
    ''' BinaryResources.GetInt(3). Values print through CStr, so they follow the current culture's
    ''' number format.
    ''' </summary>
    Public Function RETURN_WallStringSTR(ByRef n0 As WallDesign.Wall, ByRef str As String, ByRef k As Integer, ByRef _language As ProjectInfoHelper.ProjectInfo2, ByRef _units As DesignSection, ByRef UnitDistances As Integer, ByRef IsTrussLevel As Boolean, ByRef ds As CountryLookup.ProjectModel) As String
        Dim myStr As String = ""

        ' These are the default labels. minBarSpacing keeps this value unless the k test just
        ' below replaces it, while fcu is set again after the heading is built.
        Dim fcu As String = TextDecoder.Decode("", 62444)
        Dim minBarSpacing As String = TextDecoder.Decode("", 57491)

        ' UseSPA starts False and changes only when the SizeStandard of design section
        ' BinaryResources.GetInt(1) differs from BinaryResources.GetInt(0). The assigned Integer
        ' converts to Boolean, so the flag becomes True only if that value is nonzero.
        Dim UseSPA As Boolean
        Dim SteelDes As String = ""
        If (ds.DesignSections(BinaryResources.GetInt(1)).SizeStandard) <> (BinaryResources.GetInt(0)) Then
            UseSPA = BinaryResources.GetInt(0)
        End If
        ' SteelDes is inserted before each strength value below, so this one choice changes every
        ' steel and concrete entry in the string.
        If (UseSPA) Then
            SteelDes = TextDecoder.Decode("", 58808)
        Else
            SteelDes = TextDecoder.Decode("", 58765)
        End If

        ' This is the only test that localizes minBarSpacing. The fcu assigned here is overwritten
        ' before use and localized again by the same test further down.
        If (k >= BinaryResources.GetInt(3)) Then
            fcu = _language.Solvent
            minBarSpacing = _language.Finish
        End If

        Dim label_X As String
        Dim label_eorv2 As String
        Dim unit_KNperM2 As String

        ' Heading. A WallType with no Case here, such as 8 or 9, leaves the heading empty; it also
        ' matches nothing in the second Select, so only the joining text is returned. IsTrussLevel
        ' swaps the whole heading for types 0, 1, 4, 5 and 7.
        Select Case (n0.WallType)
            Case (0)
                myStr = TextDecoder.Decode("", 62828)
                If IsTrussLevel Then myStr = TextDecoder.Decode("", 57671)
                ' For type 0 the reinforcement suffix is appended to the ordinary heading. At
                ' truss level the heading is instead replaced by one of two other texts, with
                ' UsePlainConcrete picking between the pair.
                If n0.UseReinforcement Then
                    If Not IsTrussLevel Then
                        If Not n0.UsePlainConcrete Then
                            myStr = myStr + TextDecoder.Decode("", 62191)
                        Else
                            myStr = myStr + TextDecoder.Decode("", 60694)
                        End If
                    Else
                        If Not n0.UsePlainConcrete Then
                            myStr = TextDecoder.Decode("", 62894)
                        Else
                            myStr = TextDecoder.Decode("", 58925)
                        End If
                    End If
                End If
            ' The sheet type has a truss-level heading but never takes a reinforcement suffix.
            Case (1)
                myStr = TextDecoder.Decode("", 58273)
                If IsTrussLevel Then myStr = TextDecoder.Decode("", 59706)
            Case (2)
                myStr = TextDecoder.Decode("", 60568)
                ' Types 2 and 3 take their suffix by UsePlainConcrete without regard to
                ' IsTrussLevel, and type 3 shares type 0's suffix texts.
                If n0.UseReinforcement Then
                    If Not n0.UsePlainConcrete Then
                        myStr = myStr + TextDecoder.Decode("", 60992)
                    Else
                        myStr = myStr + TextDecoder.Decode("", 61774)
                    End If
                End If
            Case (3)
                myStr = TextDecoder.Decode("", 59843)
                If n0.UseReinforcement Then
                    If Not n0.UsePlainConcrete Then
                        myStr = myStr + TextDecoder.Decode("", 62191)
                    Else
                        myStr = myStr + TextDecoder.Decode("", 60694)
                    End If
                End If
            ' Types 4, 5 and 7 keep a single heading that is replaced at truss level, while types
            ' 6 and 10 always use one fixed heading.
            Case (4)
                myStr = TextDecoder.Decode("", 60837)
                If IsTrussLevel Then myStr = TextDecoder.Decode("", 57797)
            Case (5)
                myStr = TextDecoder.Decode("", 59142)
                If IsTrussLevel Then myStr = TextDecoder.Decode("", 61425)
            Case (6)
                myStr = TextDecoder.Decode("", 60812)
            Case (7)
                myStr = TextDecoder.Decode("", 57570)
                If IsTrussLevel Then myStr = TextDecoder.Decode("", 59882)
            Case (10)
                myStr = TextDecoder.Decode("", 58668)
        End Select

        ' These labels are reset on every call after the heading is built, then swapped for the
        ' _language ones under the same k test used above.
        label_X = TextDecoder.Decode("", 61113)
        label_eorv2 = TextDecoder.Decode("", 60021)
        unit_KNperM2 = TextDecoder.Decode("", 58312)
        fcu = TextDecoder.Decode("", 62444)

        If (k >= BinaryResources.GetInt(3)) Then
            label_X = _language.Pattern
            label_eorv2 = _language.Panel
            fcu = _language.Solvent
            unit_KNperM2 = _language.Sealant
        End If

        ' The same decoded text sits between the heading and the values for every wall type.
        myStr = myStr + TextDecoder.Decode("", 61452)

        ' Values. Unless noted, each number is rounded with Math.Round to
        ' BinaryResources.GetInt(3) digits; halves round to even, so at two digits 0.125 prints as
        ' 0.12. Reinforced branches read Diaphragm(GetInt(1)) and its RStop(GetInt(1)), which must
        ' exist for the wall. Type 6 has no Case here, so it gets only its heading and the joining
        ' text.
        Select Case n0.WallType
            Case 0
                ' Unreinforced type 0 lists the steel beam designation, its Sxx, the spacing S and
                ' FySteel; unlike types 2, 3 and 5, it adds no Fc.
                If Not (n0.UseReinforcement) Then
                    myStr = myStr + TextDecoder.Decode("", 57534) + n0.Beam.DES + TextDecoder.Decode("", 62890) + CStr(Math.Round(n0.Beam.Sxx, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_X + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 57499) + CStr(Math.Round(n0.FySteel, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu
                Else
                    ' Reinforced concrete lists the diaphragm height, top bar position and name,
                    ' spacing, FyRebar and Fc. The plain-concrete branch drops the bar and FyRebar
                    ' and shows FcTP before Fc.
                    If Not (n0.UsePlainConcrete) Then
                        myStr = myStr + TextDecoder.Decode("", 61884) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61425) + n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 61780) + CStr(Math.Round(n0.FyRebar, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                    Else
                        myStr = myStr + TextDecoder.Decode("", 61884) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 61347) + SteelDes + TextDecoder.Decode("", 62895) + CStr(Math.Round(n0.FcTP, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61035) + SteelDes + TextDecoder.Decode("", 57878) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                    End If
                End If
            ' The sheet type prints its designation and Sxx followed by the X label, but no
            ' spacing value, and gives FySteel with no Fc.
            Case 1
                myStr = myStr + TextDecoder.Decode("", 57412) + n0.Sheet.Designation + TextDecoder.Decode("", 62890) + CStr(Math.Round(n0.Sheet.Sxx, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_X + TextDecoder.Decode("", 59209) + label_eorv2 + TextDecoder.Decode("", 61452) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 57527) + CStr(Math.Round(n0.FySteel, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu
            Case 2
                If Not (n0.UseReinforcement) Then
                    myStr = myStr + TextDecoder.Decode("", 57534) + n0.Beam.DES + TextDecoder.Decode("", 62890) + CStr(Math.Round(n0.Beam.Sxx, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_X + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 57499) + CStr(Math.Round(n0.FySteel, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                Else
                    If Not (n0.UsePlainConcrete) Then
                        myStr = myStr + TextDecoder.Decode("", 61884) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61425) + n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 61780) + CStr(Math.Round(n0.FyRebar, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                        ' Fibre text is appended only for reinforced, non-plain walls of types 2,
                        ' 3 and 4 whose diaphragm enables it; type 0 never adds it.
                        If n0.Diaphragm(BinaryResources.GetInt(1)).UseFiberReinforcement Then
                            myStr = myStr + TextDecoder.Decode("", 61452) + WallStringFiberReinforcement(n0, _language)
                        End If
                    Else
                        ' Same content as the plain-concrete branch of type 0, differing only in
                        ' the decoded text placed before Fc.
                        myStr = myStr + TextDecoder.Decode("", 61884) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 61347) + SteelDes + TextDecoder.Decode("", 62895) + CStr(Math.Round(n0.FcTP, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61035) + SteelDes + TextDecoder.Decode("", 57878) + SteelDes + TextDecoder.Decode("", 58450) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                    End If
                End If
            Case 3
                If Not (n0.UseReinforcement) Then
                    myStr = myStr + TextDecoder.Decode("", 57534) + n0.Beam.DES + TextDecoder.Decode("", 62890) + CStr(Math.Round(n0.Beam.Sxx, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_X + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 57499) + CStr(Math.Round(n0.FySteel, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 58450) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                Else
                    If Not (n0.UsePlainConcrete) Then
                        myStr = myStr + TextDecoder.Decode("", 61884) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61425) + n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 61780) + CStr(Math.Round(n0.FyRebar, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                        If n0.Diaphragm(BinaryResources.GetInt(1)).UseFiberReinforcement Then
                            myStr = myStr + TextDecoder.Decode("", 61452) + WallStringFiberReinforcement(n0, _language)
                        End If
                    Else
                        myStr = myStr + TextDecoder.Decode("", 61884) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 61347) + SteelDes + TextDecoder.Decode("", 62895) + CStr(Math.Round(n0.FcTP, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61035) + SteelDes + TextDecoder.Decode("", 57878) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                    End If
                End If
            ' Type 4 lists both the top (RStop) and bottom (RSbot) bars. The truss and non-truss
            ' strings carry the same values and differ only in the decoded texts around the bar
            ' names, and both add fibre text when it is enabled.
            Case 4
                If Not (IsTrussLevel) Then
                    myStr = myStr + TextDecoder.Decode("", 63584) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61014) + n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61837) + n0.Diaphragm(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 59209) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61452) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 61780) + CStr(Math.Round(n0.FyRebar, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                    If n0.Diaphragm(BinaryResources.GetInt(1)).UseFiberReinforcement Then
                        myStr = myStr + TextDecoder.Decode("", 61452) + WallStringFiberReinforcement(n0, _language)
                    End If
                Else
                    myStr = myStr + TextDecoder.Decode("", 63584) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).Height, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61044) + n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 57814) + n0.Diaphragm(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 59209) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61452) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 61780) + CStr(Math.Round(n0.FyRebar, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
                    If n0.Diaphragm(BinaryResources.GetInt(1)).UseFiberReinforcement Then
                        myStr = myStr + TextDecoder.Decode("", 61452) + WallStringFiberReinforcement(n0, _language)
                    End If
                End If
            ' Type 5 always uses the beam form, whatever UseReinforcement says.
            Case 5
                myStr = myStr + TextDecoder.Decode("", 57534) + n0.Beam.DES + TextDecoder.Decode("", 62890) + CStr(Math.Round(n0.Beam.Sxx, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_X + TextDecoder.Decode("", 61400) + CStr(Math.Round(n0.S, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + label_eorv2 + TextDecoder.Decode("", 61355) + TextDecoder.Decode("", 57706) + SteelDes + TextDecoder.Decode("", 57499) + CStr(Math.Round(n0.FySteel, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 61830) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
            Case 7
                ' Type 7 prints gConc to BinaryResources.GetInt(2) digits with the unit_KNperM2
                ' label, then FyRebar and Fc.
                myStr = myStr + TextDecoder.Decode("", 61028) + CStr(Math.Round(n0.gConc, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62114) + unit_KNperM2 + TextDecoder.Decode("", 59662) + SteelDes + TextDecoder.Decode("", 61780) + CStr(Math.Round(n0.FyRebar, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62114) + fcu + TextDecoder.Decode("", 59113) + SteelDes + TextDecoder.Decode("", 58450) + CStr(Math.Round(n0.Fc, BinaryResources.GetInt(3))) + fcu
            Case 10
                ' Type 10 scales Width by _language.Scale and rounds to _language.Alignment
                ' digits, so Width 0.3 with Scale 1000 and Alignment 0 gives 300. The timber
                ' strength Fb comes from ds.StructuralMaterials at n0.TimberMatIndex, is rounded
                ' to _language.Style plus BinaryResources.GetInt(0) digits, and is followed by
                ' _language.Solvent. Math.Round throws ArgumentOutOfRangeException if either digit
                ' count falls outside 0 to 15.
                myStr = myStr + TextDecoder.Decode("", 63584) + CStr(Math.Round(n0.Width * _language.Scale, _language.Alignment)) + TextDecoder.Decode("", 62114) + minBarSpacing + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61014) + n0.Diaphragm(BinaryResources.GetInt(1)).RStop(BinaryResources.GetInt(1)).Bar.Name + TextDecoder.Decode("", 61710) + CStr(Math.Round(n0.Diaphragm(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).Position2, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58785) + CStr(Math.Round(ds.StructuralMaterials(n0.TimberMatIndex).Fb, _language.Style + BinaryResources.GetInt(0))) + _language.Solvent
        End Select
        Return myStr
    End Function

End Module
