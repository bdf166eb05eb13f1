Partial Module SectionPropertyQueries

    ''' <summary>
    ''' Creates steel section based on pile properties
    ''' </summary>
    Private Function CreateSteelHPileSection(ByVal _
        inputPile As PileRecord, ByVal aMat As Integer) As SectionModule.ConcreteSection
        ' Builds a section holding one positioned steel beam, filled from the record's extra
        ' fields. Any exception is written to the console and Nothing is returned, so callers must
        ' check for Nothing.
        Try
            '' Create the section
            Dim SteelSecHP As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))


            Dim aHPElement As SteelBeamXml.SteelBeamSection = Nothing

            ' Yield strength and modulus are taken from the steel material table before any branch
            ' runs. This way a record with no extra data still carries material values.
            aHPElement.Fy = CountryLookup.Steel(BinaryResources.GetInt(1)).Fb
            aHPElement.E = CountryLookup.Steel(BinaryResources.GetInt(1)).E
            aHPElement.Type = BinaryResources.GetInt(1)

            ''pass the information from FHWA model
            If Not inputPile.ExtraData Is Nothing Then
                ''If we have a match to the database
                If inputPile.ExtraData.ContainsKey("STEELSEC") Then
                    Dim aSection As String = CType(inputPile.ExtraData.Item("STEELSEC"), String)
                    Dim ConvtoLbs As New ImperialUnitConverter
                    Dim aSection_imperial As String = ConvtoLbs.ConvertToImperial(aSection)
                    ' The database is searched by the imperial name, and the result fills
                    ' aHPElement. Fy and E are set again right after the lookup, so the material
                    ' table values take precedence over whatever the lookup wrote.
                    Dim bFound As Boolean = SteelBeamXml.GetSteelBeamFromDataBaseNew(aSection_imperial, aHPElement, BinaryResources.GetInt(1) <> 0, aMat, BinaryResources.GetInt(0) <> 0)
                    aHPElement.Fy = CountryLookup.Steel(BinaryResources.GetInt(1)).Fb
                    aHPElement.E = CountryLookup.Steel(BinaryResources.GetInt(1)).E
                    ' On a miss, the dimensions come from the record's own fields and the raw
                    ' section string becomes the name. On a hit, the name is the converted
                    ' imperial string.
                    If Not bFound Then
                        SetHPilePropertiesFromFHWAFixed(aHPElement, inputPile.ExtraData)
                    Else
                        aSection = aSection_imperial
                    End If
                    aHPElement.Name = aSection
                Else
                    ' Without a section name, the record fields are applied first. If both H_In
                    ' and W_In are present, the geometry below then overwrites what those fields
                    ' set.
                    SetHPilePropertiesFromFHWAFixed(aHPElement, inputPile.ExtraData)
                    If inputPile.ExtraData.ContainsKey("H_In") And inputPile.ExtraData.ContainsKey("W_In") Then
                        Dim BtoFTCoeff = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(inputPile.ExtraData.Item("H_In")), "in", "m")
                        Dim DtoFTCoeff = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(inputPile.ExtraData.Item("W_In")), "in", "in")
                        ' The name changes only when both conversions return a value; otherwise
                        ' the earlier name stays.
                        If BtoFTCoeff.HasValue And DtoFTCoeff.HasValue Then aHPElement.Name = String.Format("HP{0}x{1}", BtoFTCoeff.Value * BinaryResources.GetDouble(86), DtoFTCoeff.Value * BinaryResources.GetDouble(86))
                        ' Both thicknesses get the same default here, which T_Mm replaces when
                        ' that field is present.
                        aHPElement.tf = BinaryResources.GetDouble(83)
                        aHPElement.tw = BinaryResources.GetDouble(83)


                        If inputPile.ExtraData.ContainsKey("T_Mm") Then
                            Dim TtoFTCoeff = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(inputPile.ExtraData.Item("T_Mm")), "in", "mm")
                            aHPElement.tf = (TtoFTCoeff * BinaryResources.GetDouble(88)).Value
                            aHPElement.tw = TtoFTCoeff.Value
                        End If
                        ' The nullable result is multiplied by the scale factor. If the conversion
                        ' gave no value, .Value throws and the outer Catch returns Nothing.
                        aHPElement.D = (BtoFTCoeff * BinaryResources.GetDouble(88)).Value
                        aHPElement.bf = (DtoFTCoeff * BinaryResources.GetDouble(88)).Value
                        aHPElement.Ixx = BinaryResources.GetDouble(86)
                        aHPElement.Iyy = BinaryResources.GetDouble(476)
                        ' The area is built as the web strip (depth less the flange allowance,
                        ' times web thickness) plus the flange term (factor times bf times tf).
                        aHPElement.A = (aHPElement.D - aHPElement.tf * BinaryResources.GetDouble(11)) * aHPElement.tw + BinaryResources.GetDouble(11) * aHPElement.bf * aHPElement.tf
                        ' Each elastic modulus is the inertia divided by the factor times the
                        ' matching dimension: D for the strong axis, bf for the weak axis.
                        aHPElement.Sxx = aHPElement.Ixx / (BinaryResources.GetDouble(17) * aHPElement.D)
                        aHPElement.Syy = aHPElement.Iyy / (BinaryResources.GetDouble(17) * aHPElement.bf)
                        ' The plastic moduli are set equal to the elastic ones in this branch.
                        aHPElement.Zxx = aHPElement.Sxx
                        aHPElement.Zyy = aHPElement.Syy
                    End If
                End If

            Else
                ' With no extra data, a fixed section name is looked up. The lookup result is not
                ' checked, so on a miss the seeded material values and this name remain.
                aHPElement.Name = "HPS-14x89"
                SteelBeamXml.GetSteelBeamFromDataBaseNew("HPS-14x89", aHPElement, BinaryResources.GetInt(1) <> 0, aMat, BinaryResources.GetInt(0) <> 0)
            End If

            SteelSecHP.SteelSecHasConc = BinaryResources.GetInt(1) <> 0

            ' A new list with exactly one positioned beam replaces any list the constructor made.
            Dim aPSB As New SectionModule.PositionedSteelBeam
            aPSB.SteelSection = aHPElement
            SteelSecHP.SteelBeams = New List(Of SectionModule.PositionedSteelBeam)
            SteelSecHP.SteelBeams.Add(aPSB)
            SteelSecHP.Type = BinaryResources.GetInt(20)
            ' The section takes its name from the beam, so it reflects whichever naming branch
            ' ran.
            SteelSecHP.Name = aHPElement.Name
            ''Output the Section
            Return SteelSecHP
        Catch ex As Exception
            Console.WriteLine(String.Format("error in CreateSteelHPileSection -->  {0}", ex.Message))
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Each key that is present is converted and copied into aH. A missing key, or a conversion
    ''' with no value, leaves that field as it was. Missing thicknesses are derived next, then
    ''' SetHsteelBeamProperties completes the rest. Exceptions are only logged, which can leave aH
    ''' partly filled.
    ''' </summary>
    Private Sub SetHPilePropertiesFromFHWAFixed(ByRef aH As SteelBeamXml.SteelBeamSection, ByVal aDict As Dictionary(Of String, Object))
        Try
            ''assign D
            If aDict.ContainsKey("W_In") Then
                Dim d = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("W_In")), "in", "in")
                If d.HasValue Then aH.D = d.Value
            End If

            ''assign bf and tf
            If aDict.ContainsKey("PILELENGTH") Then
                Dim lg = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("PILELENGTH")), "in", "ft")
                If lg.HasValue Then aH.bf = lg.Value
            End If

            If aDict.ContainsKey("SecModulus") Then
                Dim lg = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("SecModulus")), "in", "in3")
                If lg.HasValue Then aH.tf = lg.Value
            End If

            If aDict.ContainsKey("Web_Thickness") Then
                Dim tw = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("Web_Thickness")), "in", "IN")
                If tw.HasValue Then aH.tw = tw.Value
            End If

            If aDict.ContainsKey("Weight") Then
                Dim tw = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("Weight")), "in", "lb/ft")
                If tw.HasValue Then aH.A = tw.Value
            End If

            If aDict.ContainsKey("STEELGRADE") Then
                Dim aSteelGrade = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("STEELGRADE")), "in", "ksi")
                ' A grade is applied only when it exceeds the threshold, and it is scaled by the
                ' factor.
                If aSteelGrade.HasValue AndAlso aSteelGrade.Value > BinaryResources.GetDouble(8) Then aH.Fy = aSteelGrade.Value * BinaryResources.GetDouble(86)
            End If

            If aDict.ContainsKey("EMOD") Then
                Dim eModulus = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aDict.Item("EMOD")), "in", "ksi")
                ' The modulus follows the same threshold-and-scale rule as the steel grade.
                If eModulus.HasValue AndAlso eModulus.Value > BinaryResources.GetDouble(8) Then aH.E = eModulus.Value * BinaryResources.GetDouble(86)
            End If

            ' The flange thickness is estimated only when tf is still at the threshold and both D
            ' and bf exceed it. Web thickness is then a fixed ratio of tf.
            If aH.tf = BinaryResources.GetDouble(8) And aH.D > BinaryResources.GetDouble(8) And aH.bf > BinaryResources.GetDouble(8) Then
                aH.tf = BoreholeImport.BoreholeRowExtractor.GetFlangeThickness(aH)
                aH.tw = aH.tf * BinaryResources.GetDouble(111)
            End If

            '' If tw has not been calculated, based on no other information, set tw=tf
            If aH.tw = BinaryResources.GetDouble(8) Then aH.tw = aH.tf

            ' This must run last, because it derives the remaining properties from the dimensions
            ' filled above.
            SteelBeamXml.SetHsteelBeamProperties(aH)

        Catch ex As Exception
            Console.WriteLine($"error in SetHPileProperties -->  {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Finds the diameter in three steps: a default, then the DIA field if positive, then Daia if
    ''' positive, so Daia wins. The default Daia of -1 is ignored. The method then sets
    ''' reinforcement and material, and adjusts the bar count from BILONG#. Errors are logged and
    ''' Nothing is returned.
    ''' </summary>
    Private Function CreateDrilledShaftSection(ByRef project As CountryLookup.ProjectModel, ByVal aPMaterial As PileRecord, ByVal aRadioButton As Integer, ByRef concMatIndex As Integer, Optional Daia As Double = -1) As SectionModule.ConcreteSection


        Try
            Dim aCRSection As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))

            Dim d As Double = BinaryResources.GetDouble(198)

            If Not aPMaterial.ExtraData Is Nothing Then
                If aPMaterial.ExtraData.ContainsKey("DIA") Then
                    ''convert all to US standard and then to metric.

                    Dim DtoFT = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aPMaterial.ExtraData.Item("DIA")), "ft", "ft")
                    If DtoFT.HasValue Then
                        If DtoFT.Value > BinaryResources.GetDouble(8) Then
                            ' The converted diameter is scaled by the factor before use.
                            d = DtoFT.Value * BinaryResources.GetDouble(88)

                        End If
                    End If

                End If
            End If

            If Daia > BinaryResources.GetDouble(8) Then d = Daia
            aCRSection.Height = d
            aCRSection.Type = BinaryResources.GetInt(15)
            ' The name begins with ConfigTextTwo. CreateAugerCastSection finds and replaces that
            ' prefix to rename the section.
            aCRSection.Name = String.Format("{0}{1}-CIDH", GeometryHelpers.ConfigTextTwo, d * BinaryResources.GetDouble(85))
            ''assign reinforcement per
            aCRSection.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(93) 'dummy value
            aCRSection.RStop(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(690) 'dummy value
            ' The longitudinal bar comes from the rebar table; its SteelArea is the divisor used
            ' later for the bar count.
            aCRSection.RStop(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
            ' Shear spacing and shear bar are fixed table defaults.
            aCRSection.ShearSpacingVertical = BinaryResources.GetDouble(96)
            aCRSection.ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(3))
            '' default value.
            aCRSection.ConcMatIndex = SetFHWAConcreteMaterialFixed(aPMaterial, concMatIndex, project)


            If Not aPMaterial.ExtraData Is Nothing Then
                ''BILONG#
                If aPMaterial.ExtraData.ContainsKey("BILONG#") Then
                    ''convert all to US standard and then to metric.
                    Dim BilongVal = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aPMaterial.ExtraData.Item("BILONG#")), "ft", "in2")
                    ''update number of rebars
                    If BilongVal.HasValue Then
                        ' The bar count is total steel area divided by one bar's area. CInt rounds
                        ' to the nearest integer, with ties going to even, and the result is
                        ' clamped between the two table bounds. For example, 6.0 / 0.79 = 7.59
                        ' rounds to 8 before clamping.
                        If BilongVal.Value > BinaryResources.GetDouble(8) Then
                            Dim aAst = aCRSection.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                            ' This check prevents division by a zero or negative bar area.
                            If aAst > BinaryResources.GetDouble(8) Then
                                aCRSection.RStop(BinaryResources.GetInt(1)).Position2 = Math.Max(BinaryResources.GetInt(15), Math.Min(BinaryResources.GetInt(42), CInt(BilongVal.Value / aAst)))
                            End If
                        End If
                    End If
                End If
                ''BILONGSIZ
                If aPMaterial.ExtraData.ContainsKey("BILONGSIZ") Then
                    ''convert all to US standard and then to metric.
                    Dim BilongSizeVal = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(aPMaterial.ExtraData.Item("BILONGSIZ")), "ft", "in")
                    ' BILONGSIZ is only logged; it does not change the section.
                    If BilongSizeVal.HasValue Then
                        If BilongSizeVal.Value > BinaryResources.GetDouble(8) Then
                            Console.WriteLine(String.Format("BIlongsiz -->  {0} -- not used yet", BilongSizeVal.Value))
                        End If
                    End If
                End If
            End If

            ' The gross area is computed after the diameter is final, and the layer areas after
            ' the bar count is final. Reordering either step would use stale values.
            aCRSection.Area = aCRSection.ReturnGrossConcreteArea(BinaryResources.GetDouble(8))
            aCRSection.SetReinforcementLayerAreas()

            Return aCRSection
        Catch ex As Exception
            Console.WriteLine(String.Format("error in CreateDrilledShaftSection-> {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reuses the drilled-shaft builder with a fixed diameter from the table in place of Daia. It
    ''' then renames the section and cuts down its bar count.
    ''' </summary>
    Private Function CreateAugerCastSection(ByVal aPMaterial As PileRecord, ByVal iRadioButton As Integer, ByRef concMatIndex As Integer, ByRef project As CountryLookup.ProjectModel) As SectionModule.ConcreteSection


        Dim s As SectionModule.ConcreteSection = (CreateDrilledShaftSection(project, aPMaterial, iRadioButton, concMatIndex, BinaryResources.GetDouble(3)))
        ' If the drilled-shaft build failed, Nothing passes straight through to the caller.
        If Not s Is Nothing Then
            s.Name = s.Name.Replace(GeometryHelpers.ConfigTextTwo, "-CCP")
            ' The bar count is converted with CLng, then divided with \, which truncates. The
            ' result is kept at or above the table minimum.
            s.RStop(BinaryResources.GetInt(1)).Position2 = Math.Max(BinaryResources.GetInt(15), CLng(s.RStop(BinaryResources.GetInt(1)).Position2) \ BinaryResources.GetInt(3))
        End If
        Return s

    End Function


End Module
