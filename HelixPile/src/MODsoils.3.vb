' Reads a soil layer record from delimited text into a SoilLayer2, and computes earth-pressure
' coefficients from friction angles. StringToSoil moves one cursor through the text field by field
' in a fixed order. Fields that newer files carry are read only when the file's version number is
' high enough; older files get default values instead. The statistical defaults it applies to old
' files are the same ones Statistical_SetStandardSoilParam sets. The Rankine functions return
' active and passive coefficients for an angle in degrees or radians, and Coulomb_Ka also accounts
' for wall inclination, backfill slope and wall friction.
Partial Module MODsoils

    ''' <summary>
    ''' Fields on one line are separated by DIVS, and each line ends with CrLf. After each field the
    ''' cursor moves forward by the field's text length plus 1 for DIVS or 2 for CrLf. The length
    ''' comes from the ToString of the value already stored, so each field must be written exactly
    ''' as that value prints. For example, a field written as "2" and stored as 2 moves the cursor 1
    ''' + 1 = 2 characters. The function returns the index just past the record, where a caller can
    ''' start reading the next one.
    ''' </summary>
    Public Function StringToSoil(ByRef e As String, ByVal nST As Integer, ByRef S As EarthPressure.SoilLayer2, ByRef DIVS As String, ByRef MyVER As Double) As Integer

        ' Last valid index of e, passed as the bound to every GetTextToChar call.
        Dim Length As Integer = e.Length - 1
        Dim n As Integer = nST

        S.Name = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        Dim strVal As String = S.Name.ToString
        n += strVal.Length + 2

        ' Files at version 8.136 or later have a description line after the name; older files get
        ' a single space instead.
        If MyVER >= 8.136 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Description = strVal
            n += strVal.Length + 2
        Else
            S.Description = " "
        End If

        Dim strCOL As String = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        ' The color is stored as a 32-bit ARGB integer; CInt throws if the text is not numeric.
        Dim intCOL As Integer = CInt(strCOL)
        S.Color = System.Drawing.Color.FromArgb(intCOL)
        ' Here the raw text, not a converted value, moves the cursor, so any integer spelling is
        ' accepted.
        strVal = strCOL.ToString
        n += strVal.Length + 2
        S.UseInVariation = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        strVal = S.UseInVariation.ToString
        n += strVal.Length + 2

        ' These four boolean fields are read only to step over them, and their values are
        ' discarded. CBool(...).ToString gives "True" or "False", so each step is 5 or 6
        ' characters with DIVS, or 6 or 7 on the last field, which ends with CrLf.
        strVal = CBool(GetTextToChar(e, n, Length, DIVS, True)).ToString
        n += strVal.Length + 1

        strVal = CBool(GetTextToChar(e, n, Length, DIVS, True)).ToString
        n += strVal.Length + 1

        strVal = CBool(GetTextToChar(e, n, Length, DIVS, True)).ToString
        n += strVal.Length + 1

        strVal = CBool(GetTextToChar(e, n, Length, ControlChars.CrLf, True)).ToString
        n += strVal.Length + 2

        ' In files at version 6.01 or later, these drained and undrained flags are replaced by a
        ' second copy read further down.
        S.IsDrained = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.IsDrained.ToString
        n += strVal.Length + 1

        S.IsUndrained = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.IsUndrained.ToString
        n += strVal.Length + 1

        S.Model = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        strVal = S.Model.ToString
        n += strVal.Length + 2

        ' Cohesion, friction, the two unit weights and the two shear stiffnesses share one line;
        ' ShearStiffnessZ ends it.
        S.Cohesion = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.Cohesion.ToString
        n += strVal.Length + 1

        S.FrictionAngle = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.FrictionAngle.ToString
        n += strVal.Length + 1

        S.UnitWeightDry = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.UnitWeightDry.ToString
        n += strVal.Length + 1

        S.UnitWeightTotal = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.UnitWeightTotal.ToString
        n += strVal.Length + 1

        S.ShearStiffnessX = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.ShearStiffnessX.ToString
        n += strVal.Length + 1

        S.ShearStiffnessZ = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        strVal = S.ShearStiffnessZ.ToString
        n += strVal.Length + 2

        ' The compression and consolidation values plus the initial void ratio form the next line.
        S.Cc = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.Cc.ToString
        n += strVal.Length + 1

        S.Ch = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.Ch.ToString
        n += strVal.Length + 1

        S.Cr = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.Cr.ToString
        n += strVal.Length + 1

        S.Cv = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.Cv.ToString
        n += strVal.Length + 1

        S.InitialVoidRatio = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        strVal = S.InitialVoidRatio.ToString
        n += strVal.Length + 2

        S.ElasticModulus = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.ElasticModulus.ToString
        n += strVal.Length + 1

        S.Eoed = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.Eoed.ToString
        n += strVal.Length + 1

        S.EurRatio = GetTextToChar(e, n, Length, DIVS, True)
        ' A value above 100 is taken as an absolute unloading modulus and turned into a ratio. For
        ' example, 30000 with ElasticModulus 10000 gives 3.
        If S.EurRatio > 100.0 Then
            'Versione vecchia Erk/E
            S.EurRatio = S.EurRatio / S.ElasticModulus
        End If
        strVal = S.EurRatio.ToString
        n += strVal.Length + 1

        S.ModulusExponent = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.ModulusExponent.ToString
        n += strVal.Length + 1

        S.PoissonRatio = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.PoissonRatio.ToString
        n += strVal.Length + 1

        S.PoissonRatioUnload = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.PoissonRatioUnload.ToString
        n += strVal.Length + 1
        'A & Eps50
        S.yAngle = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        strVal = S.yAngle.ToString
        n += strVal.Length + 2

        S.e50 = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.e50.ToString
        n += strVal.Length + 1

        S.InterfaceFriction = GetTextToChar(e, n, Length, DIVS, True)
        strVal = S.InterfaceFriction.ToString
        n += strVal.Length + 1

        S.kReese = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
        strVal = S.kReese.ToString
        n += strVal.Length + 2

        ' Version 6.01 added five lines: the drained flags again, the spring type, two
        ' coefficients, the pressure coefficients, and a group of four values.
        If MyVER >= 6.01 Then
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.IsUndrained = strVal
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.IsDrained = strVal
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.SpringType = strVal
            n += strVal.Length + 2

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.Coefh = strVal
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Coefv = strVal
            n += strVal.Length + 2

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.ActiveCoefficientCv = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.RankineActiveCoefficient = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.KoNormallyConsolidated = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.PassiveCoefficientCv = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.RankinePassiveCoefficient = strVal
            n += strVal.Length + 2

            ' The first value on this line is skipped; only the cursor moves.
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.Kwu = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.Pa = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Pref = strVal
            n += strVal.Length + 2

        End If

        If MyVER >= 6.1 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.UndrainedShearStrength = strVal
            n += strVal.Length + 2
        Else
            ' SoilType is not read in this function, so this uses whatever S held on entry. For
            ' type 1, the old cohesion becomes the undrained shear strength and cohesion is set to
            ' zero.
            If S.SoilType = 1 Then 'argilla
                S.UndrainedShearStrength = S.Cohesion
                S.Cohesion = 0.0
            Else
                S.UndrainedShearStrength = 0.0
            End If
        End If

        ' In files at version 8.092 or later, the qC, qS and qNK values read here are read again
        ' further down, and those later values are the ones kept.
        If MyVER >= 6.13 Then
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.nSPT = strVal
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.qC = strVal
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.qS = strVal
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.qNK = strVal
            n += strVal.Length + 2

        End If
        If MyVER >= 7.05 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.MinSh = strVal
            n += strVal.Length + 2
        Else
            S.MinSh = 0.0
        End If

        ' This branch does not assign the LIMmD_ and LIMmU_ limits, so they keep the values S held
        ' on entry.
        If MyVER >= 7.07 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Use_Percentages = strVal
            n += strVal.Length + 2
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.STD_c = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.STD_E = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.STD_Fr = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.STD_K = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.STD_mE = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.STD_Rur = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.STD_Su = strVal
            n += strVal.Length + 2

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            ' The cursor moves by the raw text length, so any spelling CBool accepts works here.
            S.VAR_C = CBool(strVal)
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.VAR_E = CBool(strVal)
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.VAR_FR = CBool(strVal)
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.VAR_K = CBool(strVal)
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.VAR_mE = CBool(strVal)
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.VAR_Rur = CBool(strVal)
            n += strVal.Length + 1

            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.VAR_Su = CBool(strVal)
            n += strVal.Length + 2

        Else
            ' These are the same values Statistical_SetStandardSoilParam sets; the two must be
            ' changed together.
            S.Use_Percentages = True
            S.STD_Fr = 5
            S.STD_c = 5
            S.STD_Su = 5
            S.STD_E = 10
            S.STD_K = 10
            S.STD_Rur = 5
            S.STD_mE = 5
            S.LIMmD_c = -5.0
            S.LIMmD_E = -5.0
            S.LIMmD_Fr = -5.0
            S.LIMmD_K = -5.0
            S.LIMmD_mE = -5.0
            S.LIMmD_Rur = -5.0
            S.LIMmD_Su = -5.0
            S.LIMmU_c = -5.0
            S.LIMmU_E = 5.0
            S.LIMmU_Fr = 5.0
            S.LIMmU_K = 5.0
            S.LIMmU_mE = 5.0
            S.LIMmU_Rur = 5.0
            S.LIMmU_Su = 5.0

            S.VAR_C = True
            S.VAR_E = True
            S.VAR_FR = True
            S.VAR_K = True
            S.VAR_mE = True
            S.VAR_Rur = True
            S.VAR_Su = True
        End If

        ' Older files do not get a default MinK, so the value S held on entry remains.
        If MyVER >= 7.09 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.MinK = strVal
            n += strVal.Length + 2
        End If
        If MyVER >= 8.061 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Eu = strVal
            n += strVal.Length + 2
        Else
            ' Older files have no separate undrained modulus, so it copies ElasticModulus.
            S.Eu = S.ElasticModulus

        End If
        If MyVER >= 8.082 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Bond = strVal
            n += strVal.Length + 2
        Else
            ' The default bond of 20 also sets the BondNails default below for files older than
            ' 8.18.
            S.Bond = 20
        End If
        If MyVER >= 8.089 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.UseParatieResistance = strVal
            n += strVal.Length + 2
        Else
            S.UseParatieResistance = False
        End If

        ' This assignment runs for every version, so the value read above only moves the cursor,
        ' and the result is always False.
        S.UseParatieResistance = False

        ' Version 8.092 added a line of thirteen values, ending with PIindex.
        If MyVER >= 8.092 Then
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.nHammer = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.qC = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.qS = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.qNK = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.OCR = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.DR = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.D50 = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.ConstantVolumeFrictionAngle = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.FRpeak = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.N60 = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.SVeff = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, DIVS, True)
            S.SVtot = strVal
            n += strVal.Length + 1
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.PIindex = strVal
            n += strVal.Length + 2
        Else
            S.DR = -1.0
            S.D50 = -1.0
            ' For older files the constant-volume angle is the friction angle minus yAngle. For
            ' example, 32 − 2 gives 30, and the peak angle is set equal to the friction angle.
            S.ConstantVolumeFrictionAngle = S.FrictionAngle - S.yAngle
            S.FRpeak = S.FrictionAngle
            S.N60 = -1.0
            S.SVeff = -1.0
            S.SVtot = -1.0
            S.PIindex = -1.0
            S.OCR = 1.0
            S.qNK = 15.0
            S.qC = -1.0
            S.qS = -1.0
        End If

        If MyVER >= 8.095 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.PL = strVal
            n += strVal.Length + 2
        Else
            S.PL = -1.0
        End If
        If MyVER >= 8.153 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.NormalisedOcr = strVal
            n += strVal.Length + 2
        Else
            S.NormalisedOcr = 0.5
        End If

        If MyVER >= 8.158 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.Ks_Nails = strVal
            n += strVal.Length + 2
        Else
            ' Older files use the interface friction as the nail coefficient.
            S.Ks_Nails = S.InterfaceFriction
        End If

        If MyVER >= 8.169 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.SimpleClayType = strVal
            n += strVal.Length + 2
        Else
            S.SimpleClayType = 0
        End If

        If MyVER >= 8.18 Then
            strVal = GetTextToChar(e, n, Length, ControlChars.CrLf, True)
            S.BondNails = strVal
            n += strVal.Length + 2
        Else
            ' With the default bond of 20, this gives Math.Round(13.333…, 2) = 13.33.
            S.BondNails = Math.Round(S.Bond / 1.5, 2)
        End If

        If MyVER >= 9.02 Then
            ' Each call receives n, and no explicit advance follows, unlike the fields above.
            S.D10 = ModMain.GetTextToCharNew(e, n, DIVS)
            S.D30 = ModMain.GetTextToCharNew(e, n, DIVS)
            S.D60 = ModMain.GetTextToCharNew(e, n, DIVS)
            S.Cu = ModMain.GetTextToCharNew(e, n, DIVS)
            S.Ccc = ModMain.GetTextToCharNew(e, n, DIVS)
            S.eVoid = ModMain.GetTextToCharNew(e, n, DIVS)
            S.gSolids = ModMain.GetTextToCharNew(e, n, DIVS)
            S.LLlimit = ModMain.GetTextToCharNew(e, n, DIVS)
            S.PLlimit = ModMain.GetTextToCharNew(e, n, vbCrLf)
        End If

        ' The caller continues parsing from this position.
        Return n

    End Function

    ''' <summary>
    ''' Resets the statistical variation settings of S to the standard set: percentage mode on,
    ''' spreads of 5 or 10, limits of 5 in magnitude, and every variation switch on.
    ''' </summary>
    Public Sub Statistical_SetStandardSoilParam(ByRef S As EarthPressure.SoilLayer2)

        'UTILIZZARE I V.C
        S.Use_Percentages = True

        'PARAMETRI DI VARIAZIONE
        S.STD_Fr = 5
        S.STD_c = 5
        S.STD_Su = 5
        S.STD_E = 10
        S.STD_K = 10
        S.STD_Rur = 5
        S.STD_mE = 5

        'LIMITI DI VARIAZIONE
        S.LIMmD_c = -5.0
        S.LIMmD_E = -5.0
        S.LIMmD_Fr = -5.0
        S.LIMmD_K = -5.0
        S.LIMmD_mE = -5.0
        S.LIMmD_Rur = -5.0
        S.LIMmD_Su = -5.0

        S.LIMmU_c = -5.0
        S.LIMmU_E = 5.0
        S.LIMmU_Fr = 5.0
        S.LIMmU_K = 5.0
        S.LIMmU_mE = 5.0
        S.LIMmU_Rur = 5.0
        S.LIMmU_Su = 5.0

        'ATTIVAZIONE DELLE VARIAZIONE PER OGNI PARAMETRO
        S.VAR_C = True
        S.VAR_E = True
        S.VAR_FR = True
        S.VAR_K = True
        S.VAR_mE = True
        S.VAR_Rur = True
        S.VAR_Su = True 'Parametro Non Drenato

    End Sub

    '*******************************************
    '   Cette fonction retourne la valeur du 
    '   coefficient de Rankine "Ka" en fonction
    '   de l'angle de frottement "Fr".
    '*******************************************
    Public Function Rankine_Ka(ByRef Fr As Double) As Double

        Dim Coef As Double
        ' The angle is converted from degrees. Ka = (1 − sin φ)/(1 + sin φ), so 30° gives sin 0.5
        ' and 0.5/1.5 = 0.333.
        Dim locFr As Double = Fr * Math.PI / 180.0

        Try   'Pour passer outre un eventuel générateur d'exception
            ' Dans le case FR<=-PI/2
            Coef = (1 - Math.Sin(locFr)) / (1 + Math.Sin(locFr))
        Catch e As Exception
            Coef = 0.0
        End Try

        Return Coef

    End Function
    'Surcharge
    Public Function Rankine_Ka(ByRef Fr As Double, ByRef IsRad As Boolean) As Double

        Dim Coef As Double
        Dim locFr As Double = Fr

        ' When IsRad is True, the angle is used as given, so a caller already working in radians
        ' does not convert twice.
        If IsRad = False Then
            locFr = Fr * (Math.PI / 180.0)
        End If
        Try   'Pour passer outre un eventuel générateur d'exception
            ' Dans le case FR<=-PI/2
            Coef = (1 - Math.Sin(locFr)) / (1 + Math.Sin(locFr))
        Catch e As Exception
            Coef = 0.0
        End Try

        Return Coef

    End Function
    '*******************************************
    '   Cette fonction retourne la valeur du 
    '   coefficient de Rankine "Kp" en fonction
    '   de l'angle de frottement "Fr".
    '*******************************************
    Public Function Rankine_Kp(ByRef Fr As Double) As Double

        Dim Coef As Double
        ' Kp is the reciprocal form of Ka: for 30°, 1.5/0.5 = 3.
        Dim locFr As Double = Fr * Math.PI / 180.0

        Try   'Pour passer outre un eventuel générateur d'exception
            Coef = (1 + Math.Sin(locFr)) / (1 - Math.Sin(locFr))
        Catch e As Exception
            Coef = 0.0
        End Try

        Return Coef
    End Function
    'Surcharge
    Public Function Rankine_Kp(ByRef Fr As Double, ByRef IsRad As Boolean) As Double

        Dim Coef As Double
        Dim locFr As Double = Fr

        If IsRad = False Then
            ' Degrees are converted only when IsRad is False; the formula is the same as in the
            ' degree-only overload.
            locFr = Fr * (Math.PI / 180.0)
        End If

        Try   'Pour passer outre un eventuel générateur d'exception
            Coef = (1 + Math.Sin(locFr)) / (1 - Math.Sin(locFr))
        Catch e As Exception
            Coef = 0.0
        End Try

        Return Coef
    End Function
    ''' <summary>
    ''' Computes the Coulomb active coefficient from the friction angle FR, wall angle Bwall,
    ''' backfill slope aSUR and wall friction DFR. For example, with Bwall = 90°, DFR = 0 and aSUR =
    ''' 0, FR = 30° gives sin²120° = 0.75 divided by (1 + √0.25)² = 2.25. That is 0.333, the Rankine
    ''' value.
    ''' </summary>
    Public Function Coulomb_Ka(ByVal FR As Double, ByVal Bwall As Double, ByVal aSUR As Double, ByVal DFR As Double, ByVal IsRad As Boolean, ByVal ToHorizontalB As Boolean) As Double

        ' All four angles are converted together, so they must all be in the same unit.
        If Not IsRad Then
            FR = FR * (Math.PI / 180)
            DFR = DFR * (Math.PI / 180)
            Bwall = Bwall * (Math.PI / 180)
            aSUR = aSUR * (Math.PI / 180)
        End If

        ' The slope is kept within ±FR. This makes sin(FR − aSUR) non-negative in the square root;
        ' for example, a 35° slope with FR = 30° is used as 30°.
        If aSUR < 0 Then
            aSUR = Math.Max(aSUR, -FR)
        Else
            aSUR = Math.Min(aSUR, FR)
        End If
        ' The wall friction is capped at the soil friction angle, so the soil–wall contact is
        ' never rougher than the soil itself.
        DFR = Math.Min(DFR, FR)

        ' This is sin²(Bwall+FR) divided by sin²Bwall · sin(Bwall−DFR) · [1 +
        ' √(sin(FR+DFR)·sin(FR−aSUR) / (sin(Bwall−DFR)·sin(Bwall+aSUR)))]².
        Dim ka As Double = Math.Sin(Bwall + FR) * Math.Sin(Bwall + FR) /
                (Math.Sin(Bwall) * Math.Sin(Bwall) * Math.Sin(Bwall - DFR) * Math.Pow(1.0 + Math.Sqrt(Math.Sin(FR + DFR) * Math.Sin(FR - aSUR) / (Math.Sin(Bwall - DFR) * Math.Sin(Bwall + aSUR))), 2))

        ' Multiplying by sin(Bwall − DFR) keeps only the horizontal part of the thrust. For a
        ' vertical wall with DFR = 20°, the factor is sin 70° ≈ 0.94.
        If ToHorizontalB Then ka *= Math.Sin(Bwall - DFR)
        Return ka
    End Function
End Module
