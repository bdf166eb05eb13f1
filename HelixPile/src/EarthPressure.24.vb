Partial Module EarthPressure

    Partial Public Class SoilLayer2

        ' One "label = value" pair of a <soil> text: group 1 the label, group 4 the value.
        Private Const ksPattern As String = "([A-Za-z_][A-Za-z0-9_]*)(\s*)(=)\s*([^;,<>\s]+)"

        ''' <summary>
        ''' Fills soil from a "&lt;soil&gt;" text in two passes over the same "label = value"
        ''' matches. The first pass only looks for a group index, and the second writes the
        ''' individual values. Returns False only when the prefix check fails. Once the prefix is
        ''' accepted it returns True, even if no pair matched.
        ''' </summary>
        Public Shared Function SetSoilProperties(ByRef soil As SoilLayer2, ByVal strToSplit As String) As Boolean
            ' ToLower makes the prefix check case-insensitive, so "<SOIL>" is also accepted. Text
            ' with anything before the tag, even a space, is rejected.
            If Not strToSplit.ToLower.StartsWith("<soil>") Then Return False

            'Try to read groupname first. If groupName exists, fill all properties using the pre-defined values in project file...
            Dim strMatches As System.Text.RegularExpressions.MatchCollection = New System.Text.RegularExpressions.Regex(ksPattern).Matches(strToSplit)
            ' -1 means no group was given. Any parsed value that ends up above -1 after conversion
            ' selects a known soil, including 0.
            Dim intGroupIndex As Integer = -1
            ' Only the first group label whose value parses as a number counts, because of the
            ' Exit For below. A non-numeric group value is skipped, and the search continues to a
            ' later group label.
            For Each strMatch As System.Text.RegularExpressions.Match In strMatches
                Dim strLabel As String = strMatch.Groups(1).Value.Trim
                Dim strValue As String = strMatch.Groups(4).Value.Trim
                Dim dblValue As Double
                ' The value capture stops at whitespace, ";", ",", "<" and ">". So "fr=30,5"
                ' yields "30", and "fr = 30" still yields "30" because the pattern allows spaces
                ' around "=".
                If Double.TryParse(strValue, dblValue) Then
                    Select Case strLabel.ToLower
                        Case "groupname", "group_name"
                            ' Assigning a Double to an Integer rounds half to even. For example,
                            ' 2.7 gives 3 and 2.5 gives 2, so a fractional group value selects the
                            ' rounded index.
                            intGroupIndex = dblValue
                            Exit For
                    End Select
                End If
            Next

            ' Group defaults are applied before the second pass. Any explicit label in the same
            ' text therefore overrides them, wherever it appears in the string.
            If intGroupIndex > -1 Then
                ' Overwrites the layer's parameters with the set stored for that index, converted
                ' to the project's unit system taken from the shared project info.
                soil.SetParametersFromKnownSoil(CountryLookup.Project3D.GeneralInfo, intGroupIndex)
                ' Name and Description both get the preferred name. Name and description labels in
                ' the text are ignored when a group is set (see the check on the non-numeric
                ' branch).
                soil.Name = SoilTypeModule.SoilTypeCodes.ReturnPrefferedName(intGroupIndex)
                soil.Description = SoilTypeModule.SoilTypeCodes.ReturnPrefferedName(intGroupIndex)
            End If

            'Fill other properties...
            For Each strMatch As System.Text.RegularExpressions.Match In strMatches
                ' Every match is visited again, including the group label. That label is not
                ' listed below, so it reaches Case Else and is logged like an unknown property.
                Dim strLabel As String = strMatch.Groups(1).Value.Trim
                Dim strValue As String = strMatch.Groups(4).Value.Trim
                Dim dblValue As Double
                ' Flags are true only on exact equality with 1. For example, "1" and "1.0" give
                ' True, while "2", "0.999" and "-1" give False.
                Dim dblTrue As Double = 1 ' a flag written as a number is set when it reads 1
                If Double.TryParse(strValue, dblValue) Then
                    ' Labels are compared in lower case, so "FR" and "fr" both set FrictionAngle.
                    ' If a label appears twice, the later value wins.
                    Select Case strLabel.ToLower
                        Case "soiltype"
                            soil.SoilType = dblValue
                        Case "rockstrengthmodel"
                            soil.RockStrengthModel = dblValue
                        Case "fr"
                            soil.FrictionAngle = dblValue
                        Case "fru"
                            soil.FRu = dblValue
                        Case "yangle"
                            soil.yAngle = dblValue
                        Case "c"
                            soil.Cohesion = dblValue
                        Case "su"
                            soil.UndrainedShearStrength = dblValue
                        Case "gt"
                            soil.UnitWeightTotal = dblValue
                        Case "gd"
                            soil.UnitWeightDry = dblValue
                        Case "e"
                            soil.ElasticModulus = dblValue
                        Case "eu"
                            soil.Eu = dblValue
                        Case "m"
                            soil.ModulusExponent = dblValue
                        Case "v"
                            soil.PoissonRatio = dblValue
                        Case "vur"
                            soil.PoissonRatioUnload = dblValue
                        Case "pref"
                            soil.Pref = dblValue
                        Case "eoed"
                            soil.Eoed = dblValue
                        Case "cv"
                            soil.Cv = dblValue
                        Case "ch"
                            soil.Ch = dblValue
                        Case "cc"
                            soil.Cc = dblValue
                        Case "cr"
                            soil.Cr = dblValue
                        Case "e0"
                            soil.InitialVoidRatio = dblValue
                        Case "kx"
                            soil.ShearStiffnessX = dblValue
                        Case "kz"
                            soil.ShearStiffnessZ = dblValue
                        Case "gsi"
                            soil.GeologicalStrengthIndex = dblValue
                        Case "dhb"
                            soil.HoekBrownDisturbance = dblValue
                        Case "sci"
                            soil.IntactStrength = dblValue
                        Case "mi"
                            soil.HoekBrownMi = dblValue
                        Case "i"
                            soil.DilationAngle = dblValue
                        Case "j"
                            soil.FactorJ = dblValue
                        Case "rocktype"
                            soil.RockType = dblValue
                        Case "rockexacttype"
                            soil.RockExactType = dblValue
                        Case "rockquality"
                            soil.RockQuality = dblValue
                        Case "rockqu"
                            soil.RockQu = dblValue
                        Case "rqd"
                            soil.RQD = dblValue
                        Case "rock_jointsopen"
                            ' The first "=" assigns and the second compares, so the property
                            ' receives the Boolean result of dblValue = 1.
                            soil.Rock_JointsOpen = dblValue = dblTrue
                        Case "rockjoint_thickness"
                            soil.RockJoint_Thickness = dblValue
                        Case "rockjoint_spacing"
                            soil.RockJoint_Spacing = dblValue
                        Case "ratioe"
                            soil.RatioErock_Side = dblValue
                        Case "stdfr"
                            soil.STD_Fr = dblValue
                        Case "stdc"
                            soil.STD_c = dblValue
                        Case "stdsu"
                            soil.STD_Su = dblValue
                        Case "stde"
                            soil.STD_E = dblValue
                        Case "stdme"
                            soil.STD_mE = dblValue
                        Case "std_k"
                            soil.STD_K = dblValue
                        Case "std_rur"
                            soil.STD_Rur = dblValue
                        Case "bond"
                            soil.Bond = dblValue
                        Case "useparatieresistance"
                            soil.UseParatieResistance = dblValue = dblTrue
                        Case "n60"
                            soil.N60 = dblValue
                        Case "d50"
                            soil.D50 = dblValue
                        Case "dr"
                            soil.DR = dblValue
                        ' The label must be spelled exactly as written here for SVeff to be set.
                        ' Any other spelling falls to Case Else.
                        Case "svefffective"
                            soil.SVeff = dblValue
                        Case "svtot"
                            soil.SVtot = dblValue
                        Case "piindex"
                            soil.PIindex = dblValue
                        Case "frcv"
                            soil.ConstantVolumeFrictionAngle = dblValue
                        Case "frpeak"
                            soil.FRpeak = dblValue
                        Case "ocr"
                            soil.OCR = dblValue
                        Case "pl"
                            soil.PL = dblValue
                        Case "ks_nails"
                            soil.Ks_Nails = dblValue
                        Case "bond_nails"
                            soil.BondNails = dblValue
                        Case "qbearingult"
                            soil.qBearingULT = dblValue
                        Case "pymodel"
                            soil.PYmodel = dblValue
                        Case "percentfines"
                            soil.PercentFines = dblValue
                        Case "wellgradedpercent"
                            soil.WellGradedPercent = dblValue
                        ' An unknown numeric label is only written to the console. Parsing
                        ' continues, and the return value is not affected.
                        Case Else
                            Console.WriteLine(String.Format("ReadSoil(): Unexpected soil property, processing skipped: {0}", strLabel))
                    End Select
                Else
                    ' A non-numeric value is used only when no group index was found. With a
                    ' group, such pairs are dropped without any console message.
                    If intGroupIndex < 0 Then
                        'If groupIndex is missing, try to read soilname...
                        Select Case strLabel.ToLower
                            Case "name"
                                ' The value ends at the first space or separator. For example,
                                ' "name=Soft clay" stores "Soft", and "name=Clay;x" stores "Clay".
                                soil.Name = strValue
                            Case "description"
                                soil.Description = strValue
                            Case Else
                                ' Non-numeric values for numeric labels, such as "fr=abc", also
                                ' end up here and are logged, so the existing property value is
                                ' kept.
                                Console.WriteLine(String.Format("ReadSoil(): Unexpected soil property, processing skipped: {0}", strLabel))
                        End Select
                    End If
                End If

            Next
            ' Properties already set stay set. There is no rollback if some pairs were skipped.
            Return True
        End Function



    End Class

End Module
