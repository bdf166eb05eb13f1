' Holds Soil helpers that fill, parse and look up layer properties. A rock layer's strength set is
' derived by scaling base values according to a quality band. Rock type codes map to fixed display
' colours. A text command beginning with "set soil" is applied to an existing Soil in two passes:
' the first loads known-soil defaults through the shared project's general info, and the second
' overrides them with each assignment in order. A list of layers can also be searched by name.
Partial Module MODsoils
    Partial Public Class Soil

        'SPT CORRELATIONS
        'Pore pressures
        'Plasticity
        'Friction
        'Consolidation
        'Creep, lateral load resistance
        'Slope stability AWSM
        'Rock elements
        'basic strength parameters
        'advanced parameters, all related with basic
        ''' <summary>
        ''' Fills the strength set of a rock layer from base values and a quality index from 0 =
        ''' poor to 4 = excellent. This is not the 1 = Excellent to 5 = Poor scale noted on
        ''' RockQuality. Any other index leaves the layer unchanged, and the same instance is
        ''' changed and returned.
        ''' </summary>
        Private Shared Function AssignStrengthParameters(rock As Soil, strength As Integer, baseE As Double, maxE As Double, baseK As Double, baseFR As Double, baseGSI As Double, baseSci As Double, baseMi As Double) As Soil

            ' Band 2 copies the base values unchanged, and the other bands scale around it. For
            ' baseE = 20000 and baseFR = 35, band 0 gives E = 5000 and FR = 25, while band 4 gives
            ' E = 40000 and FR = 45. Permeabilities move the opposite way, from baseK times 10
            ' down to times 0.1. GSI gets offsets of -20, -10, 0, +5 and +10. c, Bond, Dhb, m_HB,
            ' s_HB and RQD are fixed per band and ignore the base values.
            Select Case strength
                Case 0 'poor
                    rock.E = baseE * 0.25
                    rock.c = 250
                    rock.FR = baseFR - 10
                    rock.Kx = baseK * 10
                    rock.Kz = baseK * 10
                    rock.Bond = 50
                    rock.GSI = baseGSI - 20
                    rock.sci = baseSci * 0.25
                    rock.mi = baseMi * 0.8
                    rock.Dhb = 0.8
                    rock.m_HB = 0.3
                    rock.s_HB = 0.0001
                    rock.RQD = 10
                    ' RockQu copies sci after sci has been scaled, so this line must stay after
                    ' the sci line; the same order holds in every band.
                    rock.RockQu = rock.sci

                Case 1 'fair
                    rock.E = baseE * 0.5
                    rock.c = 500
                    rock.FR = baseFR - 5
                    rock.Kx = baseK * 5
                    rock.Kz = baseK * 5
                    rock.Bond = 100
                    rock.GSI = baseGSI - 10
                    rock.sci = baseSci * 0.5
                    rock.mi = baseMi * 0.9
                    rock.Dhb = 0.6
                    rock.m_HB = 0.5
                    rock.s_HB = 0.001
                    rock.RQD = 30
                    rock.RockQu = rock.sci

                Case 2 'good
                    rock.E = baseE * 1
                    rock.c = 1000
                    rock.FR = baseFR
                    rock.Kx = baseK
                    rock.Kz = baseK
                    rock.Bond = 250
                    rock.GSI = baseGSI
                    rock.sci = baseSci
                    rock.mi = baseMi
                    rock.Dhb = 0.4
                    rock.m_HB = 1
                    rock.s_HB = 0.005
                    rock.RQD = 50
                    rock.RockQu = rock.sci

                Case 3 'very good
                    rock.E = baseE * 1.5
                    rock.c = 1500
                    rock.FR = baseFR + 5
                    rock.Kx = baseK * 0.5
                    rock.Kz = baseK * 0.5
                    rock.Bond = 500
                    rock.GSI = baseGSI + 5
                    rock.sci = baseSci * 1.5
                    rock.mi = baseMi * 1.1
                    rock.Dhb = 0.3
                    rock.m_HB = 2
                    rock.s_HB = 0.01
                    rock.RQD = 75
                    rock.RockQu = rock.sci

                Case 4 'excellent
                    rock.E = baseE * 2
                    rock.c = 2000
                    rock.FR = baseFR + 10
                    rock.Kx = baseK * 0.1
                    rock.Kz = baseK * 0.1
                    rock.Bond = 1000
                    rock.GSI = baseGSI + 10
                    rock.sci = baseSci * 2
                    rock.mi = baseMi * 1.2
                    rock.Dhb = 0.1
                    rock.m_HB = 3
                    rock.s_HB = 0.02
                    rock.RQD = 90
                    rock.RockQu = rock.sci
            End Select

            Return rock
        End Function

        ''' <summary>
        ''' Maps a rock type code to a fixed opaque RGB colour; the three-argument FromArgb gives
        ''' alpha 255. No instance state is read. All codes are distinct, so the order of the cases
        ''' does not matter. Several codes share a colour: 5, 27 and 35 all give (200,180,160), and
        ''' 4 and 17 both give (230,210,180). A colour therefore cannot be mapped back to one type.
        ''' </summary>
        Public Function GetRockTypeColor(rockType As Integer) As Color
            Select Case rockType
                Case 1  ' Reconstituted Rock
                    Return Color.FromArgb(255, 240, 200)

                Case 2  ' Igneous Rocks
                    Return Color.FromArgb(250, 235, 215)

                Case 3  ' Sedimentary - Massive
                    Return Color.FromArgb(220, 200, 170)

                Case 4  ' Sedimentary - Soft
                    Return Color.FromArgb(230, 210, 180)

                Case 5  ' Sedimentary - Anhydrite
                    Return Color.FromArgb(200, 180, 160)

                Case 6  ' Metamorphic - Rocks
                    Return Color.FromArgb(190, 170, 140)

                Case 7  ' Metamorphic - Soft
                    Return Color.FromArgb(255, 220, 170)

                Case 8  ' Sediment-Poor Igneous Rocks
                    Return Color.FromArgb(230, 220, 190)

                Case 9  ' Intact Tough 1
                    Return Color.FromArgb(210, 190, 160)

                Case 10 ' Intact Tough 2
                    Return Color.FromArgb(220, 190, 170)

                Case 11 ' Intact Tough 3
                    Return Color.FromArgb(225, 200, 180)

                Case 12 ' Intact Tough 4
                    Return Color.FromArgb(255, 210, 180)

                Case 29 ' Sedimentary - Limestone/Marl
                    Return Color.FromArgb(240, 200, 170)

                Case 27 ' Sedimentary - Marl & Sandstone / Sedimentary - Sandstone
                    Return Color.FromArgb(200, 180, 160)

                Case 14 ' Reconstituted Rock CDW Fine Grained
                    Return Color.FromArgb(220, 190, 180)

                Case 16 ' Reconstituted Rock CDW Coarse Grained
                    Return Color.FromArgb(250, 215, 185)

                Case 34 ' Metamorphic - Sand Greywacke & Conglomerates / Metamorphic - Shale / Slates
                    Return Color.FromArgb(240, 210, 190)

                Case 18 ' Metamorphic - Sericite Schist
                    Return Color.FromArgb(235, 215, 190)

                Case 33 ' Sericite Phyllite
                    Return Color.FromArgb(245, 220, 195)

                Case 32 ' Metamorphic - Quartzitic Phyllite
                    Return Color.FromArgb(190, 200, 160)

                Case 15 ' Reconstituted Rock Sand Lime France / Weak Concrete 7.5MPa
                    Return Color.FromArgb(235, 215, 185)

                Case 24 ' Strong Concrete 25MPa / Reinforced Concrete 30-50MPa
                    Return Color.FromArgb(230, 200, 175)

                Case 25 ' Strong Reinforced Concrete 50-80MPa
                    Return Color.FromArgb(210, 190, 160)

                Case 26 ' High Strength Bolt 1000MPa
                    Return Color.FromArgb(225, 200, 170)

                Case 35 ' Rock Bolt 1000MPa
                    Return Color.FromArgb(200, 180, 160)

                Case 17 ' Reconstituted Rock Paste Mix
                    Return Color.FromArgb(230, 210, 180)

                Case 19 ' Reconstituted Rock Suspension Mix
                    Return Color.FromArgb(220, 200, 170)

                Case 36 ' Timber Pile
                    Return Color.FromArgb(205, 180, 175)

                ' Returned for every code not listed above, such as 0, 13, 20 or any negative
                ' code.
                Case Else
                    Return Color.FromArgb(230, 220, 200)
            End Select
        End Function


        ''' <summary>
        ''' Applies a text command to the given Soil in place. It returns False only when the
        ''' command does not start with "set soil" (case-insensitive). Any other command returns
        ''' True, even if nothing in it was recognised.
        ''' </summary>
        Public Shared Function SetSoilProperties(ByRef soil As Soil, command As String) As Boolean
            'Set Soil(no = 4).Kx = 5.55e5, knownsoil = 4, Su = 8000, E = 9000, Comment = "He Aie", FR = 50, yAngle = 30
            If Not command.ToLower.StartsWith("set soil") Then Return False

            ' Only assignments written as .Name = value are captured, so a name must follow a dot.
            ' The value runs over letters, digits, underscore, dot and minus, so 5.55e5 is taken
            ' whole. A value starting with a quote does not match, and a space ends the value.
            Dim matches = New Text.RegularExpressions.Regex("\.(\w+)\s*=\s*([\w\.\-]+)", Text.RegularExpressions.RegexOptions.IgnoreCase).Matches(command)

            ' -1 means no known soil was named. The same value later decides whether name and
            ' description may be set from the command.
            Dim knowSoilTypeFromCommand As Integer = -1
            'FIRST PASS: Check if a known soil type is specified
            For Each match As Text.RegularExpressions.Match In matches
                Dim parameter As String = match.Groups(1).Value.Trim()
                Dim value As String = match.Groups(2).Value.Trim()

                Dim nValue As Double
                ' Values are parsed with the current culture's number format; a known soil entry
                ' whose value is not numeric is ignored.
                If Double.TryParse(value, nValue) Then
                    Select Case parameter.ToLower
                        Case "knowsoiltype", "knownsoil"
                            ' CInt rounds to the nearest integer with halves going to even, so 4.5
                            ' gives 4. A value too large for Integer throws OverflowException.
                            knowSoilTypeFromCommand = CInt(nValue)
                            ' Only the first numeric known soil entry counts; any later ones are
                            ' not read in this pass.
                            Exit For ' Stop at first match
                    End Select
                End If
            Next

            'If best match was found, initialize with its parameters
            If knowSoilTypeFromCommand > 0 Then
                ' Defaults are loaded before the second pass, so explicit assignments in the same
                ' command override them. A known soil value of 0 or below loads nothing. Because
                ' that value is not -1, it still blocks name and description below.
                soil.SetParametersFromKnownSoil(MOD_3D_Project.Project3D.GeneralInfo, knowSoilTypeFromCommand)
                ' Name and Description are taken from the known soil
                soil.Name = KnownSoil.ReturnPrefferedName(knowSoilTypeFromCommand)
                ' Name and Description both receive the same preferred name.
                soil.Description = KnownSoil.ReturnPrefferedName(knowSoilTypeFromCommand)
            End If

            ' SECOND PASS: Process all parameters (now on top of any known soil defaults)
            For Each match As Text.RegularExpressions.Match In matches
                Dim parameter As String = match.Groups(1).Value.Trim()
                Dim value As String = match.Groups(2).Value.Trim()

                Dim nValue As Double
                Dim isNumeric As Boolean = Double.TryParse(value, nValue)

                If isNumeric Then
                    Select Case parameter.ToLower
                        ' Integer-typed properties go through CInt, with the same rounding and
                        ' overflow behaviour as in the first pass.
                        Case "soiltype" : soil.SoilType = CInt(nValue)
                        Case "rockstrengthmodel" : soil.RockStrengthModel = CInt(nValue)
                        Case "fr" : soil.FR = nValue
                        Case "fru" : soil.FRu = nValue
                        Case "yangle" : soil.yAngle = nValue
                        Case "c" : soil.c = nValue
                        Case "su" : soil.Su = nValue
                        Case "gt" : soil.gt = nValue
                        Case "gd" : soil.gd = nValue
                        Case "e" : soil.E = nValue
                        Case "eu" : soil.Eu = nValue
                        Case "m" : soil.m = nValue
                        Case "v" : soil.v = nValue
                        Case "vur" : soil.vur = nValue
                        Case "pref" : soil.Pref = nValue
                        Case "eoed" : soil.Eoed = nValue
                        Case "cv" : soil.Cv = nValue
                        Case "ch" : soil.Ch = nValue
                        Case "cc" : soil.Cc = nValue
                        Case "cr" : soil.Cr = nValue
                        Case "e0" : soil.e0 = nValue
                        Case "kx" : soil.Kx = nValue
                        Case "kz" : soil.Kz = nValue
                        Case "gsi" : soil.GSI = nValue
                        Case "dhb" : soil.Dhb = nValue
                        Case "sci" : soil.sci = nValue
                        Case "mi" : soil.mi = nValue
                        Case "m_hb" : soil.m_HB = nValue
                        Case "s_hb" : soil.s_HB = nValue
                        Case "rocktype" : soil.RockType = CInt(nValue)
                        Case "rockexacttype" : soil.RockExactType = CInt(nValue)
                        Case "rockquality" : soil.RockQuality = CInt(nValue)
                        Case "rockqu" : soil.RockQu = nValue
                        Case "rqd" : soil.RQD = nValue
                        ' Flags treat any nonzero number as True and 0 as False.
                        Case "rock_jointsopen" : soil.Rock_JointsOpen = (nValue <> 0)
                        Case "rockjoint_thickness" : soil.RockJoint_Thickness = nValue
                        Case "rockjoint_spacing" : soil.RockJoint_Spacing = nValue
                        Case "ratioerock_side" : soil.RatioErock_Side = nValue
                        Case "std_fr" : soil.STD_Fr = nValue
                        Case "std_c" : soil.STD_c = nValue
                        Case "std_su" : soil.STD_Su = nValue
                        Case "std_e" : soil.STD_E = nValue
                        Case "std_me" : soil.STD_mE = nValue
                        Case "std_k" : soil.STD_K = nValue
                        Case "std_rur" : soil.STD_Rur = nValue
                        Case "bond" : soil.Bond = nValue
                        Case "useparatieresistance" : soil.UseParatieResistance = (nValue <> 0)
                        Case "n60" : soil.N60 = nValue
                        Case "d50" : soil.D50 = nValue
                        Case "dr" : soil.DR = nValue
                        Case "sveff" : soil.SVeff = nValue
                        Case "svtot" : soil.SVtot = nValue
                        Case "piindex" : soil.PIindex = nValue
                        Case "frcv" : soil.FRcv = nValue
                        Case "frpeak" : soil.FRpeak = nValue
                        Case "ocr" : soil.OCR = nValue
                        Case "pl" : soil.PL = nValue
                        Case "ks_nails" : soil.Ks_Nails = nValue
                        Case "bondnails" : soil.BondNails = nValue
                        Case "qbearingult" : soil.qBearingULT = nValue
                        Case "py_model" : soil.PYmodel = CInt(nValue)
                        Case "percentfines" : soil.PercentFines = nValue
                        Case "wellgradedpercent" : soil.WellGradedPercent = nValue
                        ' Unknown names are only written to the console; the command still returns
                        ' True.
                        Case Else : Console.WriteLine($"Warning: Unrecognized numeric parameter '{parameter}', skipping...")
                    End Select

                ElseIf knowSoilTypeFromCommand < 0 Then ' Handle string parameters (only when no known soil was specified)
                    ' Non-numeric values reach this point. Name and description are taken only
                    ' when no known soil was given, so the known soil's names are never replaced.
                    ' Because a value cannot contain spaces, a name set here is a single token.
                    Select Case parameter.ToLower
                        Case "name" : soil.Name = value
                        Case "description" : soil.Description = value
                        Case Else : Console.WriteLine($"Warning: Unrecognized string parameter '{parameter}', skipping...")
                    End Select
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Scans the list from index 0 and returns the first layer whose name equals NAME_TO_MATCH,
        ''' ignoring case, or -1 if none does. Layers with empty or Nothing names are skipped, so an
        ''' empty search name always gives -1. NAME_TO_MATCH must not be Nothing once a named layer
        ''' is reached, because ToLower is called on it. Neither ByRef argument is reassigned.
        ''' </summary>
        Public Shared Function ReturnSoilIndexFromName(ByRef L As List(Of Soil), ByRef NAME_TO_MATCH As String) As Integer  'returns the index or "-1" if not found
            For n = 0 To L.Count - 1
                If L(n).Name <> "" Then
                    If L(n).Name.ToLower = NAME_TO_MATCH.ToLower Then Return n
                End If
            Next
            Return -1
        End Function

    End Class
End Module
