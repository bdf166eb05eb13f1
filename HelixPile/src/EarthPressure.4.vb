Imports System.Math

Partial Friend Module EarthPressure

    ''' <summary>
    ''' Reads one soil record from Source, starting at StartPos, and fills pSoil field by field in a
    ''' fixed order. It returns the character position just past the last field it consumed. Release
    ''' decides which optional blocks the record holds, and blocks missing from an older record get
    ''' defaults instead. Nothing is caught, so a CInt, CDbl or CBool that cannot convert its text
    ''' throws InvalidCastException and leaves pSoil partly filled.
    ''' </summary>
    Public Function StringToSoil(ByRef Source As String, StartPos As Integer, ByRef pSoil As SoilLayer2, ByRef Delimiter As String, ByRef Release As Double) As Integer


        ' MaxLen is the full string length, and it is the limit passed to every GetTextToChar call
        ' below.
        Dim MaxLen As Integer = Source.Length - 0
        Dim i As Integer = StartPos
        Dim Temp As String

        ' Two cursor rules run through the whole method. A field read with an empty terminator is
        ' followed by three characters that the +3 steps over. A field read up to Delimiter
        ' advances by its own length only. Getting either count wrong shifts every later field.
        pSoil.Name = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
        Temp = (pSoil.Name.ToString())
        ' The cursor moves by the length of the value as ToString writes it back, not by the raw
        ' text, so the record must hold each value in exactly that form. CBool text must be
        ' spelled True or False (4 or 5 characters). Numbers must match the current-culture
        ' ToString output, and CDbl also parses with that culture.
        i = i + Temp.Length + 3
        If Release >= 254 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.Description = Temp
            ' Records below Release 254 have no description field, so nothing is read here and the
            ' cursor stays where it is.
            i = i + Temp.Length + 3
        Else
            pSoil.Description = ""
        End If
        Dim ColText As String = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
        Dim col As Integer = CInt(ColText)
        ' The colour is one integer holding packed ARGB, as Color.FromArgb(Int32) expects. Here
        ' the advance uses the raw ColText, so any integer spelling keeps the cursor aligned.
        pSoil.Color = Color.FromArgb(col)
        Temp = (ColText.ToString())
        i = i + Temp.Length + 3
        pSoil.UseInVariation = CBool(UnitConversions.GetTextToChar(Source, i, MaxLen, "", False))
        Temp = (pSoil.UseInVariation.ToString())
        i = i + Temp.Length + 3
        ' These three flags and the one after them are converted only to move the cursor past
        ' them; no pSoil field is written from them.
        Dim IsClay As Boolean = CBool((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (IsClay.ToString())
        i = i + Temp.Length + 0
        Dim IsSand As Boolean = CBool((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (IsSand.ToString())
        i = i + Temp.Length + 0
        Dim IsRock As Boolean = CBool((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (IsRock.ToString())
        i = i + Temp.Length + 0
        Temp = (CBool(UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)).ToString())
        i = i + Temp.Length + 3                                            ' IsAdvanced No va. Killed

        ' IsDrained and IsUndrained set here are replaced by the Release 203 block below, which
        ' stores the same two flags again.
        pSoil.IsDrained = CBool((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.IsDrained.ToString())
        i = i + Temp.Length + 0
        pSoil.IsUndrained = CBool((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.IsUndrained.ToString())
        i = i + Temp.Length + 0
        pSoil.Model = CInt(UnitConversions.GetTextToChar(Source, i, MaxLen, "", False))
        Temp = (pSoil.Model.ToString())
        i = i + Temp.Length + 3
        pSoil.Cohesion = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.Cohesion.ToString())
        i = i + Temp.Length + 0 '********************************************** *************************************************
        pSoil.FrictionAngle = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.FrictionAngle.ToString())
        i = i + Temp.Length + 0
        pSoil.UnitWeightDry = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.UnitWeightDry.ToString())
        i = i + Temp.Length + 0
        pSoil.UnitWeightTotal = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.UnitWeightTotal.ToString())
        i = i + Temp.Length + 0
        pSoil.ShearStiffnessX = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.ShearStiffnessX.ToString())
        i = i + Temp.Length + 0
        pSoil.ShearStiffnessZ = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)))
        Temp = (pSoil.ShearStiffnessZ.ToString())
        i = i + Temp.Length + 3
        pSoil.Cc = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.Cc.ToString())
        i = i + Temp.Length + 0 '******************************************************************************************
        pSoil.Ch = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.Ch.ToString())
        i = i + Temp.Length + 0
        pSoil.Cr = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.Cr.ToString())
        i = i + Temp.Length + 0
        pSoil.Cv = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.Cv.ToString())
        i = i + Temp.Length + 0
        pSoil.InitialVoidRatio = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)))
        Temp = (pSoil.InitialVoidRatio.ToString())
        i = i + Temp.Length + 3
        pSoil.ElasticModulus = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.ElasticModulus.ToString())
        i = i + Temp.Length + 0
        pSoil.Eoed = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.Eoed.ToString())
        i = i + Temp.Length + 0
        pSoil.EurRatio = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        ' A value above 88 is taken as an absolute unload modulus and turned into a ratio of
        ' ElasticModulus. For example, 30000 with E of 10000 gives 3, while values up to 88 are
        ' kept as ratios. With ElasticModulus 0, this Double division yields positive Infinity
        ' rather than an error.
        If pSoil.EurRatio > 88 Then pSoil.EurRatio = pSoil.EurRatio / pSoil.ElasticModulus
        Temp = (pSoil.EurRatio.ToString())
        i = i + Temp.Length + 0
        pSoil.ModulusExponent = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.ModulusExponent.ToString())
        i = i + Temp.Length + 0   '******************************************************************************************
        pSoil.PoissonRatio = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.PoissonRatio.ToString())
        i = i + Temp.Length + 0
        pSoil.PoissonRatioUnload = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.PoissonRatioUnload.ToString())
        i = i + Temp.Length + 0
        pSoil.yAngle = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)))
        Temp = (pSoil.yAngle.ToString())
        i = i + Temp.Length + 3
        pSoil.e50 = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.e50.ToString())
        i = i + Temp.Length + 0
        pSoil.InterfaceFriction = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)))
        Temp = (pSoil.InterfaceFriction.ToString())
        i = i + Temp.Length + 0
        pSoil.kReese = CDbl((UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)))
        Temp = (pSoil.kReese.ToString())
        i = i + Temp.Length + 3
        ' From Release 203 the record carries the drainage flags again, the spring type and
        ' coefficients, the earth-pressure coefficients and the reference pressures. The blocks
        ' are tested in file order and their thresholds do not ascend. A Release 1000 record, for
        ' example, has this block, the description, Eu, BondNails and the grain sizes, but none of
        ' the 3434 to 3445 blocks.
        If Release >= 203 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            ' Undrained is read before drained here, the reverse of the earlier reads, and these
            ' values replace the ones stored there.
            pSoil.IsUndrained = CBool(Temp)
            i = i + Temp.Length + 0                              ' OJO IsUndrained
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.IsDrained = CBool(Temp)
            i = i + Temp.Length + 0                               ' OJO IsDrained
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.SpringType = CInt(Temp)
            i = i + Temp.Length + 3                                 ' Spring Type
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.Coefh = CDbl(Temp)
            i = i + Temp.Length + 0                                ' Coefh
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.Coefv = CDbl(Temp)
            i = i + Temp.Length + 3                                ' Coefv
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.ActiveCoefficientCv = CDbl(Temp)
            i = i + Temp.Length + 0                                ' KaCV
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.RankineActiveCoefficient = CDbl(Temp)
            i = i + Temp.Length + 0                                ' KaP
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.KoNormallyConsolidated = CDbl(Temp)
            i = i + Temp.Length + 0                                ' KoNC
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.PassiveCoefficientCv = CDbl(Temp)
            i = i + Temp.Length + 0                                ' KpCV
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.RankinePassiveCoefficient = CDbl(Temp)
            i = i + Temp.Length + 3                                ' KpP
            ' This field between KpP and Kwu is read only to advance the cursor; its value is not
            ' stored.
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.Kwu = CDbl(Temp)
            i = i + Temp.Length + 0                                ' Kwu
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.Pa = CDbl(Temp)
            i = i + Temp.Length + 0                                ' Pa
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.Pref = CDbl(Temp)
            i = i + Temp.Length + 3                                ' Pref
        End If
        '**************************************************************************************
        '********************************************************************************************
        '********************************************************************************************
        If Release >= 3434 Then
            ' From Release 3434, Su has its own field. For older records, undrained strength is
            ' taken from Cohesion in the Else branch.
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.UndrainedShearStrength = CDbl(Temp)
            i = i + Temp.Length + 3                                ' Su

        Else
            ' SoilType is not set by this method, so the test uses whatever pSoil held on entry. A
            ' clay record with Cohesion 50 ends with UndrainedShearStrength 50 and Cohesion 0.
            ' Other types get Su 0 and keep their cohesion.
            If pSoil.SoilType = MODsoils.SoilType.CLAY Then
                pSoil.UndrainedShearStrength = pSoil.Cohesion
                pSoil.Cohesion = 0
            Else
                pSoil.UndrainedShearStrength = 0
            End If
        End If
        '*************************************************************************************************
        '*************************************************************************************************
        If Release >= 3435 Then
            ' For Release 3435 to 3440, these values last only until the Release 3441 test below,
            ' whose Else branch sets qC and qS to 0 and qNK to 12. From 3441 on, they are read
            ' again from a later field, which replaces these.
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.nSPT = CDbl(Temp)
            i = i + Temp.Length + 0                                ' nSPT
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.qC = CDbl(Temp)
            i = i + Temp.Length + 0                                ' qc
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.qS = CDbl(Temp)
            i = i + Temp.Length + 0                                ' qs
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.qNK = CDbl(Temp)
            i = i + Temp.Length + 3                                ' qnk
        End If
        '**************************************************************************************************
        '*************************************************************************************************
        If Release >= 3436 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.MinSh = CDbl(Temp)
            i = i + Temp.Length + 3                                ' MinSh
        Else
            ' Records before 3436 have no MinSh field, so it defaults to 0.
            pSoil.MinSh = 0
        End If
        '*************************************************************************************************
        '*************************************************************************************************
        If Release >= 3437 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            ' From Release 3437 the record carries the percentage flag, then seven standard
            ' deviations and seven variation flags, both in the order c, E, Fr, K, mE, Rur, Su.
            ' The LIMmD and LIMmU limits are not in the record and are set only in the Else
            ' branch. For these releases they keep the values pSoil had on entry.
            pSoil.Use_Percentages = CBool(Temp)
            i = i + Temp.Length + 3
            '********************
            '* Standards
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.STD_c = CDbl(Temp)
            i = i + Temp.Length + 0 ' STD_c
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.STD_E = CDbl(Temp)
            i = i + Temp.Length + 0 ' STD_E
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.STD_Fr = CDbl(Temp)
            i = i + Temp.Length + 0 ' STD_Fr
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.STD_K = CDbl(Temp)
            i = i + Temp.Length + 0 ' STD_K
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.STD_mE = CDbl(Temp)
            i = i + Temp.Length + 0 ' STD_mE
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.STD_Rur = CDbl(Temp)
            i = i + Temp.Length + 0 ' STD_Rur
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.STD_Su = CDbl(Temp)
            i = i + Temp.Length + 3 ' STD_Su
            '********************
            '* Variación
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.VAR_C = CBool(Temp)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.VAR_E = CBool(Temp)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.VAR_FR = CBool(Temp)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.VAR_K = CBool(Temp)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.VAR_mE = CBool(Temp)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.VAR_Rur = CBool(Temp)
            i = i + Temp.Length + 0
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.VAR_Su = CBool(Temp)
            i = i + Temp.Length + 3
        Else
            ' Older records get fixed defaults: standard deviations of 60, or 85 for E and K.
            ' Lower limits are all 150, and upper limits are 60 except c at 150. All variation
            ' flags are off.
            pSoil.Use_Percentages = False
            'Variación Estandar
            pSoil.STD_Fr = 60
            pSoil.STD_c = 60
            pSoil.STD_Su = 60
            pSoil.STD_E = 85
            pSoil.STD_K = 85
            pSoil.STD_Rur = 60
            pSoil.STD_mE = 60
            'Limites mínimos
            pSoil.LIMmD_c = 150
            pSoil.LIMmD_E = 150
            pSoil.LIMmD_Fr = 150
            pSoil.LIMmD_K = 150
            pSoil.LIMmD_mE = 150
            pSoil.LIMmD_Rur = 150
            pSoil.LIMmD_Su = 150
            'Limites máximos
            pSoil.LIMmU_c = 150
            pSoil.LIMmU_E = 60
            pSoil.LIMmU_Fr = 60
            pSoil.LIMmU_K = 60
            pSoil.LIMmU_mE = 60
            pSoil.LIMmU_Rur = 60
            pSoil.LIMmU_Su = 60
            'Variación
            pSoil.VAR_C = False
            pSoil.VAR_E = False
            pSoil.VAR_FR = False
            pSoil.VAR_K = False
            pSoil.VAR_mE = False
            pSoil.VAR_Rur = False
            pSoil.VAR_Su = False
        End If
        ' There is no Else here, so records before 3438 leave MinK at whatever value pSoil already
        ' held.
        If Release >= 3438 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.MinK = CDbl(Temp)
            i = i + Temp.Length + 3 'MinK
        End If
        ' Before Release 858 there is no separate undrained modulus, so Eu copies the
        ' ElasticModulus read earlier.
        If Release >= 858 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.Eu = CDbl(Temp)
            i = i + Temp.Length + 3    'Eu
        Else
            pSoil.Eu = pSoil.ElasticModulus
        End If

        ' Bond defaults to 0 before 3439, and the BondNails fallback further down derives from it.
        If Release >= 3439 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.Bond = CDbl(Temp)
            i = i + Temp.Length + 3 ' Bond
        Else
            pSoil.Bond = 0
        End If

        If Release >= 3440 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.UseParatieResistance = CBool(Temp)
            i = i + Temp.Length + 3                        '           UseParatieResistance!!!!
        Else
            pSoil.UseParatieResistance = True
        End If
        ' This runs after both branches, so UseParatieResistance ends True for every release. The
        ' read above only moves the cursor past the stored flag.
        pSoil.UseParatieResistance = True

        If Release >= 3441 Then
            ' From Release 3441 the record re-reads qC, qS and qNK at this later position,
            ' replacing what the 3435 block stored. It then adds OCR, relative density, grain
            ' size, friction angles, N60, vertical stresses and the plasticity index.
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.nHammer = CDbl(Temp)
            i = i + Temp.Length + 0                    ' nHammer
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.qC = CDbl(Temp)
            i = i + Temp.Length + 0                    ' Qc
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.qS = CDbl(Temp)
            i = i + Temp.Length + 0                    ' qS
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.qNK = CDbl(Temp)
            i = i + Temp.Length + 0                    ' qnk
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.OCR = CDbl(Temp)
            i = i + Temp.Length + 0                    ' OCR
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.DR = CDbl(Temp)
            i = i + Temp.Length + 0                    ' DR
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.D50 = CDbl(Temp)
            i = i + Temp.Length + 0                    ' D50
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.ConstantVolumeFrictionAngle = CDbl(Temp)
            i = i + Temp.Length + 0                   ' FRcv
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.FRpeak = CDbl(Temp)
            i = i + Temp.Length + 0                   ' FR pEAK
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.N60 = CDbl(Temp)
            i = i + Temp.Length + 0                   ' N60
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.SVeff = CDbl(Temp)
            i = i + Temp.Length + 0                  ' SVeef
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, Delimiter, False)
            pSoil.SVtot = CDbl(Temp)
            i = i + Temp.Length + 0                  ' SVtot
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.PIindex = CDbl(Temp)
            i = i + Temp.Length + 3                 ' PIindex
        Else
            pSoil.DR = 0
            pSoil.D50 = 0
            ' Without stored values, the constant-volume angle is the friction angle less yAngle,
            ' so 34 and 4 give 30. The peak angle equals the friction angle.
            pSoil.ConstantVolumeFrictionAngle = pSoil.FrictionAngle - pSoil.yAngle
            pSoil.FRpeak = pSoil.FrictionAngle
            pSoil.N60 = 0
            pSoil.SVeff = 0
            pSoil.SVtot = 0
            pSoil.PIindex = 0
            ' OCR defaults to 1 and qNK to 12 for these older records.
            pSoil.OCR = 1
            pSoil.qNK = 12
            pSoil.qC = 0
            pSoil.qS = 0
        End If

        If Release >= 3442 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.PL = CDbl(Temp)
            i = i + Temp.Length + 3                 'PL
        Else
            pSoil.PL = 0
        End If

        ' The nOCR field (3445) sits before Ks_Nails (3443) and SimpleClayType (3444) in the
        ' record, so the tests follow field order, not numeric order. A Release 3444 record has
        ' Ks_Nails and SimpleClayType, while nOCR falls back to 2.5.
        If Release >= 3445 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.NormalisedOcr = CDbl(Temp)
            i = i + Temp.Length + 3                 'nOCR
        Else
            pSoil.NormalisedOcr = 2.5
        End If

        If Release >= 3443 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.Ks_Nails = CDbl(Temp)
            i = i + Temp.Length + 3                 'Ks_nails
        Else
            ' Without its own field, Ks_Nails takes the InterfaceFriction value read earlier.
            pSoil.Ks_Nails = pSoil.InterfaceFriction
        End If

        If Release >= 3444 Then
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.SimpleClayType = CInt(Temp)
            i = i + Temp.Length + 3                 'SimpleClayType
        Else
            ' SimpleClayType defaults to 1 before 3444.
            pSoil.SimpleClayType = 1
        End If

        If Release >= 214 Then                                             ' For Version Beta  06-2020
            Temp = UnitConversions.GetTextToChar(Source, i, MaxLen, "", False)
            pSoil.BondNails = CDbl(Temp)
            i = i + Temp.Length + 3                 ' Bond Nails
        Else
            ' For example, Bond 100 gives 8. Any Release below 214 is also below 3439, so Bond was
            ' set to 0 above and this always yields 0.
            pSoil.BondNails = Math.Round(pSoil.Bond / 12.5, 3)
        End If

        If Release >= 622 Then                                             ' For Version project 2023
            ' These nine grain-size and index values are read with GetTextToCharNew, which
            ' receives the cursor directly. No length is added to i here, so the returned position
            ' moves past them only if that call advances i.
            pSoil.D10 = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.D30 = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.D60 = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.Cu = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.Ccc = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.eVoid = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.gSolids = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            pSoil.LLlimit = UnitConversions.GetTextToCharNew(Source, i, Delimiter)
            ' The last value ends at ChrW(ElementCount24) rather than at Delimiter.
            pSoil.PLlimit = UnitConversions.GetTextToCharNew(Source, i, ChrW(ElementCount24))
        End If

        ' Returning i lets a caller resume parsing Source just after the last field of this
        ' record.
        Return i
    End Function

End Module
