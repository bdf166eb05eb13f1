' Gathers Soil calculations and lookup tables. Instance methods derive a modulus from SpringType
' and OCR, a value scaled from gt by the project's unit system, and an at-rest coefficient that
' can also fill a missing KoNC for SoilType 1. AdjustSoilsMix blends a second soil into a first by
' a ratio: AdjustProperty mixes most fields linearly, while FR is mixed through its tangent.
' Shared functions translate integer indices to code strings and descriptions and back, reading
' module-level constants and SoilDescriptionSecondaryTable, and fall back to a default on unknown
' input. EstimateRockParameters builds a new Soil from a rock-type group, derives its
' earth-pressure fields from the final FR, and converts units last.
Partial Module MODsoils
    Partial Public Class Soil

        ''' <summary>
        ''' Returns a modulus chosen by SpringType. An OCR of exactly 1 takes the base value, and
        ''' any other OCR, above or below 1, multiplies it by rEur (rkur in case 2). The SVeff
        ''' parameter hides the Soil field of the same name, so only the stress passed in is used.
        ''' </summary>
        Public Function GetEatSVE(ByRef myOCR As Double, ByRef SVeff As Double) As Double
            Dim RES As Double
            Select Case Me.SpringType
                Case 0
                    If (myOCR = 1) Then RES = Me.E Else RES = Me.E * Me.rEur
                Case 1
                    ' Power law on stress. With E = 20000, Pref = 100, SVeff = 400 and m = 0.5,
                    ' the result is 20000 × 4^0.5 = 40000, or 120000 when OCR is 2 and rEur is 3.
                    ' A Pref of 0 makes the ratio infinite (NaN if SVeff is also 0), and SVeff = 0
                    ' with m > 0 gives 0.
                    If (myOCR = 1) Then RES = Me.E * (SVeff / Pref) ^ m Else RES = (Me.E * Me.rEur) * (SVeff / Pref) ^ m
                Case 2
                    ' Case 2 ignores stress entirely and uses f, scaled by rkur rather than rEur
                    ' when OCR is not 1.
                    If (myOCR = 1) Then RES = Me.f Else RES = Me.f * Me.rkur
                Case 3
                    ' Case 3 computes the same expression as case 1, so these two SpringType
                    ' values give identical results here.
                    If (myOCR = 1) Then RES = Me.E * (SVeff / Pref) ^ m Else RES = Me.E * Me.rEur * (SVeff / Pref) ^ m
            End Select
            ' A SpringType outside 0 to 3 matches no Case, so RES keeps its default of 0 and the
            ' caller receives 0.
            Return RES
        End Function 'uses stress dependent soil modulus due to the power law defined by the user
        ''' <summary>
        ''' Multiplies gt by the project's ConvG and divides by a constant chosen by the unit
        ''' system. Both settings are read from MOD_3D_Project.GeneralInfo at call time, so the
        ''' result follows the current project setting rather than anything stored on the soil.
        ''' </summary>
        Public Function rho()
            ' UnitSystem 1 divides by 32.1768 and every other value divides by 9.81. For example,
            ' gt = 18 with ConvG = 1 under any system other than 1 gives 18 / 9.81 ≈ 1.835.
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
                Return Me.gt * MOD_3D_Project.GeneralInfo.ConvG / 32.1768
            Else
                Return Me.gt * MOD_3D_Project.GeneralInfo.ConvG / 9.81
            End If
        End Function
        ''' <summary>
        ''' Adjusts physical properties of the soil based on the properties of a mixing soil, allowing of transitional soil layer modeling when curves are smooth
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="SoilMix"></param>
        ''' <param name="RAT"></param>
        ''' <remarks></remarks>
        Public Shared Sub AdjustSoilsMix(ByRef S As Soil, ByRef SoilMix As Soil, ByRef RAT As Double, ByRef IsRadians As Boolean, ByRef UseRadians As Boolean, ByRef ForceSecondSoilType As Boolean)
            ' S is changed in place and SoilMix is only read. Each blended field moves linearly
            ' from S's value at RAT = 0 to SoilMix's value at RAT = 1. RAT is not clamped, so
            ' values outside 0 to 1 extrapolate. Fields not handled here, such as Su or m, keep
            ' S's own values.
            S.gd = AdjustProperty(S.gd, SoilMix.gd, RAT)
            S.gt = AdjustProperty(S.gt, SoilMix.gt, RAT)
            S.c = AdjustProperty(S.c, SoilMix.c, RAT)
            S.E = AdjustProperty(S.E, SoilMix.E, RAT)
            S.rEur = AdjustProperty(S.rEur, SoilMix.rEur, RAT)
            ' FR is mixed through its tangent rather than linearly, and IsRadians states which
            ' unit both soils' FR are in. For example, 30° and 40° at RAT = 0.5 give tangents
            ' 0.5774 and 0.8391, whose mix is 0.7082. Atan of that is about 35.3°, not 35°.
            If IsRadians Then
                Dim myTan1 As Double = Tan(S.FR)
                Dim myTan2 As Double = Tan(SoilMix.FR)
                Dim Mytanfres As Double = AdjustProperty(myTan1, myTan2, RAT)
                S.FR = Math.Atan(Mytanfres) 'convert back to the original definition
            Else
                Dim myTan1 As Double = Tan(ToRadians(S.FR))
                Dim myTan2 As Double = Tan(ToRadians(SoilMix.FR))
                Dim Mytanfres As Double = AdjustProperty(myTan1, myTan2, RAT)
                ' Math.Atan returns radians, so after either branch S.FR is in radians whatever
                ' IsRadians said.
                S.FR = Math.Atan(Mytanfres) 'convert back to the original definition
            End If
            ' S.FR is passed through DEG only when UseRadians is False. When UseRadians is True,
            ' S.FR stays in the radians produced by Math.Atan.
            If Not UseRadians Then S.FR = DEG(S.FR)

            ' Without this flag S keeps its own SoilType and SpringType whatever RAT is. With it,
            ' both are copied whole from SoilMix and are never blended.
            If ForceSecondSoilType Then
                S.SoilType = SoilMix.SoilType 'force to undrained or drained but nevers allow for transitional
                S.SpringType = SoilMix.SpringType
            End If
            S.Kx = AdjustProperty(S.Kx, SoilMix.Kx, RAT)
            S.Kz = AdjustProperty(S.Kz, SoilMix.Kz, RAT)
            S.v = AdjustProperty(S.v, SoilMix.v, RAT)
            S.qBearingULT = AdjustProperty(S.qBearingULT, SoilMix.qBearingULT, RAT)
        End Sub
        ''' <summary>
        ''' Linear interpolation, val1 × (1 − RAT) + val2 × RAT. For val1 = 18, val2 = 20 and RAT =
        ''' 0.25 this gives 13.5 + 5 = 18.5. The ByRef parameters are never assigned, so the
        ''' caller's variables stay unchanged.
        ''' </summary>
        Public Shared Function AdjustProperty(ByRef val1 As Double, ByRef val2 As Double, ByRef RAT As Double) As Double
            Return val1 * (1 - RAT) + val2 * RAT
        End Function
        ''' <summary>
        ''' Applies the per-soil reset to every soil in L, in list order, and each soil decides on
        ''' its own whether it qualifies.
        ''' </summary>
        Public Shared Sub ResetKoForClaysIfZero(ByRef L As List(Of Soil))
            For Each S In L
                S.ResetKoForClaysIfZero()
            Next
        End Sub
        Public Sub ResetKoForClaysIfZero()
            ' Only a SoilType 1 soil whose KoNC is still 0 is filled. A nonzero KoNC is never
            ' overwritten, and other soil types keep their 0.
            If SoilType = 1 AndAlso KoNC = 0 Then
                ' Passing 1 makes the OCR factor 1^nOCR = 1, so the stored value is the plain 1 −
                ' sin term, for example 0.5 for an angle of 30.
                Me.KoNC = KoJacky(1)
            End If
        End Sub
        Public Function KoJacky(ByRef MyOCR As Double) As Double
            ' The function name serves as the result variable and is built up over three steps. FR
            ' and FRcv both go through ToRadians before Sin.
            KoJacky = 1 - Sin(ToRadians(FR))
            If SoilType = 1 Then
                ' For SoilType 1, a positive FRcv replaces FR in the base term. An FRcv of 0 or
                ' below falls back to FR, and other soil types always use FR.
                If FRcv > 0 Then
                    KoJacky = 1 - Sin(ToRadians(FRcv)) 'This is the inplane KoNC for clays
                End If
            End If
            ' The OCR factor multiplies whichever base was chosen. FR = 30, MyOCR = 4 and nOCR =
            ' 0.5 give 0.5 × 4^0.5 = 1.0. With nOCR = 0 the OCR has no effect, and MyOCR = 0 with
            ' nOCR > 0 gives 0.
            KoJacky = KoJacky * MyOCR ^ nOCR
        End Function
        '''<summary>
        '''Returns a description based on a code number
        ''' </summary>
        '''<param name="typeID"></param>
        '''<returns></returns>
        Public Shared Function GetGeneralSoilTypeCodeFHWADFLT2(ByVal typeID As Integer) As String
            ' Indices 0 to 5 map to the same strings, in the same order, as
            ' GetAllGeneralSoilTypeCodesFHWADFLT2 and GetGeneralSoilTypeFromCodeFHWADFLT2. The
            ' three must be edited together for round trips to keep working.
            Select Case typeID
                Case 0
                    Return "NONE"
                Case 1
                    Return "Cohesive"
                Case 2
                    Return "Intermediate Geomaterials"
                Case 3
                    Return "Non-Cohesive"
                Case 4
                    Return SoilDescriptionPrimaryDesc_ROCK
                Case 5
                    Return "Variable"
                ' Any other index gives an empty string, which GetGeneralSoilTypeFromCodeFHWADFLT2
                ' would turn into -1.
                Case Else
                    Return ""
            End Select
        End Function

        '''<summary>
        '''Returns the description of a code number.
        ''' </summary>
        '''<param name="typeID"></param>
        '''<returns></returns>
        Public Shared Function GetGeneralSoilTypeDescriptionFHWADFLT2(ByVal typeID As Integer) As String
            ' Codes and descriptions are the same strings in this classification, so this forwards
            ' to the code lookup.
            Return GetGeneralSoilTypeCodeFHWADFLT2(typeID)
        End Function

        '''<summary>
        '''Returns an index of a code letter.
        ''' </summary>
        '''<param name="code"></param>
        '''<returns></returns>
        Public Shared Function GetGeneralSoilTypeFromCodeFHWADFLT2(ByVal code As String) As Integer
            ' Trim removes surrounding blanks, but case is kept, so "cohesive" does not match
            ' "Cohesive" and yields -1. A Nothing code throws on Trim.
            Select Case code.Trim()
                Case "NONE"
                    Return 0
                Case "Cohesive"
                    Return 1
                Case "Intermediate Geomaterials"
                    Return 2
                Case "Non-Cohesive"
                    Return 3
                Case SoilDescriptionPrimaryDesc_ROCK
                    Return 4
                Case "Variable"
                    Return 5
                Case Else
                    ' -1 is the not-found marker that IsValidGeneralSoilTypeCodeFHWADFLT2 tests
                    ' for, while 0 is a real entry.
                    Return -1
            End Select
        End Function

        '''<summary>
        ''' Gets if the code is available
        ''' </summary>
        '''<param name="code"></param>
        '''<returns></returns>
        Public Shared Function IsValidGeneralSoilTypeCodeFHWADFLT2(ByVal code As String) As Boolean
            Return (GetGeneralSoilTypeFromCodeFHWADFLT2(code) <> -1)
        End Function
        '''<summary>
        ''' Gets all the valid codes to check during input
        ''' </summary>
        '''<returns></returns>
        Public Shared Function GetAllGeneralSoilTypeCodesFHWADFLT2() As List(Of String)
            ' Each entry's position in this list equals the index
            ' GetGeneralSoilTypeFromCodeFHWADFLT2 returns for it, so list index and stored type
            ' number line up.
            Return New List(Of String) From {
                "NONE",
                "Cohesive",
                "Intermediate Geomaterials",
                "Non-Cohesive",
                SoilDescriptionPrimaryDesc_ROCK,
                "Variable"
            }
        End Function

        '''<summary>
        ''' Returns a code based on an index number
        ''' </summary>
        '''<param name="plasticityType"></param>
        '''<returns></returns>
        Public Shared Function GetSoilPlasticityCode(ByVal plasticityType As Integer) As String
            ' Unknown indices fall back to the same code as 0, so a bad index cannot be told apart
            ' from an explicit 0.
            Select Case plasticityType
                Case 0
                    Return SoilPlasticityCode_NA
                Case 1
                    Return SoilPlasticityCode_LP
                Case 2
                    Return SoilPlasticityCode_HP
                Case Else
                    Return SoilPlasticityCode_NA
            End Select
        End Function

        '''<summary>
        '''Returns a description based on a number.
        ''' </summary>
        '''<param name="plasticityType"></param>
        '''<returns></returns>
        Public Shared Function GetSoilPlasticityDescription(ByVal plasticityType As Integer) As String
            Select Case plasticityType
                Case 0
                    Return SoilPlasticityDesc_NA
                Case 1
                    Return SoilPlasticityDesc_LP
                Case 2
                    Return SoilPlasticityDesc_HP
                Case Else
                    Return SoilPlasticityDesc_NA
            End Select
        End Function

        '''<summary>
        '''Returns an index to a plasticity based on a letter code
        ''' </summary>
        '''<param name="code"></param>
        '''<returns></returns>
        Public Shared Function GetSoilPlasticityFromCode(ByVal code As String) As Integer
            ' Unlike the general type lookup, the code is upper-cased as well as trimmed before
            ' matching. An unrecognised code returns 0 rather than a not-found marker.
            Select Case code.Trim().ToUpper()
                Case SoilPlasticityCode_NA
                    Return 0
                Case SoilPlasticityCode_LP
                    Return 1
                Case SoilPlasticityCode_HP
                    Return 2
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Chains code to index to description, so an unknown code ends at the description for
        ''' index 0.
        ''' </summary>
        Public Shared Function GetSoilPlasticityDescriptionFromCode(ByVal code As String) As String
            Return GetSoilPlasticityDescription(GetSoilPlasticityFromCode(code))
        End Function

        '''<summary>
        '''Attempts to classify a primary description into a soil type (0=sand, 1=clay, 2=silt)
        ''' </summary>
        '''<returns></returns>
        Public Shared Function ConvertPrimaryDescriptionToSoilType(ByVal primaryDescription As Integer) As Integer
            ' Takes an index from the primary description numbering (0 to 29, as in
            ' GetSoilDescriptionPrimaryCode) and returns an index in the 0 to 5 range that
            ' GetSoilTypeDescription reads. Every value from 0 to 29 appears in exactly one Case,
            ' so Case Else only handles numbers outside that range. For example, 18 maps to 0,
            ' which GetSoilTypeDescription turns into SoilDescriptionPrimaryDesc_SA, and 4 maps to
            ' 3, read there as SoilDescriptionPrimaryDesc_GR.
            Select Case primaryDescription
                Case 10, 18, 26
                    Return 0
                Case 3, 9, 14, 19, 24
                    Return 1
                Case 6, 11, 15, 21, 23
                    Return 2
                Case 4, 8, 20, 25
                    Return 3
                Case 2, 12, 17, 22, 27, 29
                    Return 5
                Case 1, 7, 16, 28
                    Return 4
                Case 5
                    Return 0
                Case 0, 13
                    Return 4 'consider intermediate geomaterials
                Case Else
                    Return 0  'undefined
            End Select
        End Function

        ''' <summary>
        ''' The soilType parameter hides the SoilType field, since Visual Basic names ignore case,
        ''' so the result depends only on the argument and not on this instance. Anything outside 0
        ''' to 5 gives SoilDescriptionPrimaryDesc_UNK.
        ''' </summary>
        Public Function GetSoilTypeDescription(ByVal soilType As Integer) As String
            Select Case soilType
                Case 0
                    Return SoilDescriptionPrimaryDesc_SA
                Case 1
                    Return SoilDescriptionPrimaryDesc_CL
                Case 2
                    Return SoilDescriptionPrimaryDesc_SI
                Case 3
                    Return SoilDescriptionPrimaryDesc_GR
                Case 4
                    Return "Intermediate Materials"
                Case 5
                    Return SoilDescriptionPrimaryDesc_ROCK
                Case Else
                    Return SoilDescriptionPrimaryDesc_UNK
            End Select
        End Function

        '''<summary>
        ''' Translates a type index into a string code value (e.g. Sand)
        ''' </summary>
        '''<param name="soilDescType"></param>
        '''<returns></returns>
        Public Shared Function GetSoilDescriptionPrimaryCode(ByVal soilDescType As Integer) As String
            ' The indices 0 to 29 here, in GetSoilDescriptionPrimaryDescription and in
            ' GetSoilDescriptionPrimaryFromCode form one shared numbering, which
            ' ConvertPrimaryDescriptionToSoilType also reads. An entry added or moved in one place
            ' must be matched in the others. Out-of-range indices give the same result as 0.
            Select Case soilDescType
                Case 0
                    Return SoilDescriptionPrimaryCode_UNK
                Case 1
                    Return SoilDescriptionPrimaryCode_ASPH
                Case 2
                    Return SoilDescriptionPrimaryCode_BAS
                Case 3
                    Return SoilDescriptionPrimaryCode_CL
                Case 4
                    Return SoilDescriptionPrimaryCode_CLGR
                Case 5
                    Return SoilDescriptionPrimaryCode_CLSA
                Case 6
                    Return SoilDescriptionPrimaryCode_CLSI
                Case 7
                    Return SoilDescriptionPrimaryCode_CONC
                Case 8
                    Return SoilDescriptionPrimaryCode_GR
                Case 9
                    Return SoilDescriptionPrimaryCode_GRCL
                Case 10
                    Return SoilDescriptionPrimaryCode_GRSA
                Case 11
                    Return SoilDescriptionPrimaryCode_GRSI
                Case 12
                    Return SoilDescriptionPrimaryCode_LMSTN
                Case 13
                    Return SoilDescriptionPrimaryCode_NOSMP
                Case 14
                    Return SoilDescriptionPrimaryCode_ORCL
                Case 15
                    Return SoilDescriptionPrimaryCode_ORSI
                Case 16
                    Return SoilDescriptionPrimaryCode_PT
                Case 17
                    Return SoilDescriptionPrimaryCode_ROCK
                Case 18
                    Return SoilDescriptionPrimaryCode_SA
                Case 19
                    Return SoilDescriptionPrimaryCode_SACL
                Case 20
                    Return SoilDescriptionPrimaryCode_SAGR
                Case 21
                    Return SoilDescriptionPrimaryCode_SASI
                Case 22
                    Return SoilDescriptionPrimaryCode_SASTN
                Case 23
                    Return SoilDescriptionPrimaryCode_SI
                Case 24
                    Return SoilDescriptionPrimaryCode_SICL
                Case 25
                    Return SoilDescriptionPrimaryCode_SIGR
                Case 26
                    Return SoilDescriptionPrimaryCode_SISA
                Case 27
                    Return SoilDescriptionPrimaryCode_SISTN
                Case 28
                    Return SoilDescriptionPrimaryCode_TRASH
                Case 29
                    Return SoilDescriptionPrimaryCode_WROCK
                Case Else
                    Return SoilDescriptionPrimaryCode_UNK
            End Select
        End Function

        '''<summary>
        ''' Translates a type index into a string description value (e.g. Sand)
        ''' </summary>
        '''<param name="soilDescType"></param>
        '''<returns></returns>
        Public Shared Function GetSoilDescriptionPrimaryDescription(ByVal soilDescType As Integer) As String
            ' Uses the same index order as GetSoilDescriptionPrimaryCode, but returns the
            ' description constant instead of the code constant.
            Select Case soilDescType
                Case 0
                    Return SoilDescriptionPrimaryDesc_UNK
                Case 1
                    Return SoilDescriptionPrimaryDesc_ASPH
                Case 2
                    Return SoilDescriptionPrimaryDesc_BAS
                Case 3
                    Return SoilDescriptionPrimaryDesc_CL
                Case 4
                    Return SoilDescriptionPrimaryDesc_CLGR
                Case 5
                    Return SoilDescriptionPrimaryDesc_CLSA
                Case 6
                    Return SoilDescriptionPrimaryDesc_CLSI
                Case 7
                    Return SoilDescriptionPrimaryDesc_CONC
                Case 8
                    Return SoilDescriptionPrimaryDesc_GR
                Case 9
                    Return SoilDescriptionPrimaryDesc_GRCL
                Case 10
                    Return SoilDescriptionPrimaryDesc_GRSA
                Case 11
                    Return SoilDescriptionPrimaryDesc_GRSI
                Case 12
                    Return SoilDescriptionPrimaryDesc_LMSTN
                Case 13
                    Return SoilDescriptionPrimaryDesc_NOSMP
                Case 14
                    Return SoilDescriptionPrimaryDesc_ORCL
                Case 15
                    Return SoilDescriptionPrimaryDesc_ORSI
                Case 16
                    Return SoilDescriptionPrimaryDesc_PT
                Case 17
                    Return SoilDescriptionPrimaryDesc_ROCK
                Case 18
                    Return SoilDescriptionPrimaryDesc_SA
                Case 19
                    Return SoilDescriptionPrimaryDesc_SACL
                Case 20
                    Return SoilDescriptionPrimaryDesc_SAGR
                Case 21
                    Return SoilDescriptionPrimaryDesc_SASI
                Case 22
                    Return SoilDescriptionPrimaryDesc_SASTN
                Case 23
                    Return SoilDescriptionPrimaryDesc_SI
                Case 24
                    Return SoilDescriptionPrimaryDesc_SICL
                Case 25
                    Return SoilDescriptionPrimaryDesc_SIGR
                Case 26
                    Return SoilDescriptionPrimaryDesc_SISA
                Case 27
                    Return SoilDescriptionPrimaryDesc_SISTN
                Case 28
                    Return SoilDescriptionPrimaryDesc_TRASH
                Case 29
                    Return SoilDescriptionPrimaryDesc_WROCK
                Case Else
                    Return SoilDescriptionPrimaryDesc_UNK
            End Select
        End Function

        '''<summary>
        ''' Returns an index to a primary description based on a code
        ''' </summary>
        '''<param name="code"></param>
        '''<returns></returns>
        Public Shared Function GetSoilDescriptionPrimaryFromCode(ByVal code As String) As Integer
            ' Inverse of GetSoilDescriptionPrimaryCode, applied after trimming and upper-casing.
            ' An unmatched code returns 0, the same index as the unknown entry, so bad input reads
            ' as unknown instead of failing.
            Select Case code.Trim().ToUpper()
                Case SoilDescriptionPrimaryCode_UNK
                    Return 0
                Case SoilDescriptionPrimaryCode_ASPH
                    Return 1
                Case SoilDescriptionPrimaryCode_BAS
                    Return 2
                Case SoilDescriptionPrimaryCode_CL
                    Return 3
                Case SoilDescriptionPrimaryCode_CLGR
                    Return 4
                Case SoilDescriptionPrimaryCode_CLSA
                    Return 5
                Case SoilDescriptionPrimaryCode_CLSI
                    Return 6
                Case SoilDescriptionPrimaryCode_CONC
                    Return 7
                Case SoilDescriptionPrimaryCode_GR
                    Return 8
                Case SoilDescriptionPrimaryCode_GRCL
                    Return 9
                Case SoilDescriptionPrimaryCode_GRSA
                    Return 10
                Case SoilDescriptionPrimaryCode_GRSI
                    Return 11
                Case SoilDescriptionPrimaryCode_LMSTN
                    Return 12
                Case SoilDescriptionPrimaryCode_NOSMP
                    Return 13
                Case SoilDescriptionPrimaryCode_ORCL
                    Return 14
                Case SoilDescriptionPrimaryCode_ORSI
                    Return 15
                Case SoilDescriptionPrimaryCode_PT
                    Return 16
                Case SoilDescriptionPrimaryCode_ROCK
                    Return 17
                Case SoilDescriptionPrimaryCode_SA
                    Return 18
                Case SoilDescriptionPrimaryCode_SACL
                    Return 19
                Case SoilDescriptionPrimaryCode_SAGR
                    Return 20
                Case SoilDescriptionPrimaryCode_SASI
                    Return 21
                Case SoilDescriptionPrimaryCode_SASTN
                    Return 22
                Case SoilDescriptionPrimaryCode_SI
                    Return 23
                Case SoilDescriptionPrimaryCode_SICL
                    Return 24
                Case SoilDescriptionPrimaryCode_SIGR
                    Return 25
                Case SoilDescriptionPrimaryCode_SISA
                    Return 26
                Case SoilDescriptionPrimaryCode_SISTN
                    Return 27
                Case SoilDescriptionPrimaryCode_TRASH
                    Return 28
                Case SoilDescriptionPrimaryCode_WROCK
                    Return 29
                Case Else
                    Return 0
            End Select
        End Function

        '''<summary>
        ''' Returns a description based on a code
        ''' </summary>
        '''<param name="code"></param>
        '''<returns></returns>
        Public Shared Function GetSoilDescriptionPrimaryDescriptionFromCode(ByVal code As String) As String
            ' Goes from code to index to description, so an unrecognised code ends at
            ' SoilDescriptionPrimaryDesc_UNK through index 0.
            Return GetSoilDescriptionPrimaryDescription(GetSoilDescriptionPrimaryFromCode(code))
        End Function

        '''<summary>
        ''' Gets the secondary description based on a code or index
        ''' </summary>
        '''<param name="code"></param>
        '''<returns></returns>
        Public Shared Function GetSecondarySoilDescriptionFromCode(ByVal code As Integer) As String
            ' Each SoilDescriptionSecondaryTable entry maps an integer to a pair whose Item1 is
            ' read as the short code and Item2 as the description. The key is checked before it is
            ' read, and a missing key gives SoilDescriptionPrimaryDesc_UNK.
            If SoilDescriptionSecondaryTable.ContainsKey(code) Then
                Return SoilDescriptionSecondaryTable(code).Item2
            Else
                Return SoilDescriptionPrimaryDesc_UNK
            End If
        End Function

        ''' <summary>
        ''' Reads Item1 from the same table, and a missing key gives SoilPlasticityCode_NA instead
        ''' of the unknown description used above.
        ''' </summary>
        Public Shared Function GetSecondarySoilShortCodeFromCode(ByVal code As Integer) As String
            If SoilDescriptionSecondaryTable.ContainsKey(code) Then
                Return SoilDescriptionSecondaryTable(code).Item1
            Else
                Return SoilPlasticityCode_NA
            End If
        End Function

        '''<summary>
        ''' Gets secondary soil index from compound code
        ''' </summary>
        '''<param name="shortCode"></param>
        '''<returns></returns>
        Public Shared Function GetSecondaryCodeFromShortCode(ByVal shortCode As String) As Integer
            ' Linear scan over Item1 using an ordinal, case-insensitive comparison. If two entries
            ' share a short code, the first in the table's enumeration order wins.
            For Each kvp As KeyValuePair(Of Integer, (String, String)) In SoilDescriptionSecondaryTable
                If String.Equals(kvp.Value.Item1, shortCode, StringComparison.OrdinalIgnoreCase) Then
                    Return kvp.Key
                End If
            Next
            ' If the table holds a key 0, a match on it and no match at all both return 0.
            Return 0 'default for none
        End Function

        ''' <summary>
        ''' Same scan over Item2, the description, with the same case-insensitive rule and the same
        ''' 0 fallback.
        ''' </summary>
        Public Shared Function GetSecondaryCodeFromDescription(ByVal description As String) As Integer
            For Each kvp As KeyValuePair(Of Integer, (String, String)) In SoilDescriptionSecondaryTable
                If String.Equals(kvp.Value.Item2, description, StringComparison.OrdinalIgnoreCase) Then
                    Return kvp.Key
                End If
            Next
            Return 0 'default to none
        End Function
        ''' <summary>
        ''' Names cover -1 to 34. EstimateRockParameters also has groups for 35 and 36, which get
        ''' "Unknown Rock Type" from here.
        ''' </summary>
        Public Shared Function GetRockTypeName(rockType As Integer) As String
            Select Case rockType
                Case -1
                    Return "Not Defined"
                Case 0
                    Return SoilDescriptionPrimaryDesc_LMSTN
                Case 1
                    Return "Marble"
                Case 2
                    Return "Mudstone"
                Case 3
                    Return SoilDescriptionPrimaryDesc_SISTN
                Case 4
                    Return "Shale"
                Case 5
                    Return "Slate"
                Case 6
                    Return SoilDescriptionPrimaryDesc_SASTN
                Case 7
                    Return "Quartzite"
                Case 8
                    Return "Andesite"
                Case 9
                    Return "Dolerite"
                Case 10
                    Return "Diabase"
                Case 11
                    Return "Rhyolite"
                Case 12
                    Return "Amphibole"
                Case 13
                    Return "Gabbro"
                Case 14
                    Return "Gneiss"
                Case 15
                    Return "Granite"
                Case 16
                    Return "Rorite"
                Case 17
                    Return "Quartz Diorite"
                Case 18
                    Return "Woodbine Shale"
                Case 19
                    Return "Conglomerate"
                Case 20
                    Return "Breccia"
                Case 21
                    Return "Dolomite"
                Case 22
                    Return "Chalk"
                Case 23
                    Return "Schist"
                Case 24
                    Return "Phyllite"
                Case 25
                    Return "Migmatite"
                Case 26
                    Return SoilDescriptionPrimaryDesc_BAS
                Case 27
                    Return "Dacite"
                Case 28
                    Return "Tuff"
                Case 29
                    Return "Obsidian" ' ("Perlite Obsidian")
                Case 30
                    Return "Pumice"
                Case 31
                    Return "Peridotite"
                Case 32
                    Return "Syenite"
                Case 33
                    Return "Diorite"
                Case 34
                    Return "Amphibolite"
                Case Else
                    Return "Unknown Rock Type"
            End Select
        End Function
        ''' <summary>
        ''' Builds a fresh Soil for a rock type. The type picks a group of fixed values for gt, v
        ''' and RockStrengthModel, and AssignStrengthParameters, given strength and the group's
        ''' numeric arguments, returns the Soil that the rest of the method carries forward. The
        ''' remaining fields are then derived from the final FR and Bond. Values are set for
        ''' UnitSystem 1 and converted once at the end when MyI uses another system.
        ''' </summary>
        Public Shared Function EstimateRockParameters(rockType As Integer, strength As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional PreferredRockStrengthModel As Integer = 0) As Soil
            ' RockExactType keeps the requested index even when the type falls into Case Else.
            Dim TheRock As New Soil With {.RockExactType = rockType}
            TheRock.Description = GetRockTypeName(rockType)
            'Type	E0 (psi)	E0 (kPa)	σc (ksi)	σc (MPa)	m	s	f	c (psi)	c (kPa)	φ (°)	Ko	υ	γ (pcf)	γ (kN/m3)
            'Amphibolite (gneiss) 	4	24 370 000	167 960	22	151.6	28.8	0.02	166.46	167.2	1,151.30	1,147.32	33	48	0.9	0.24	0.21	175	27.486
            'Amphibolite (schist) 	2	10 410 000	71 729	21	144.7	6.1	0.01	82.86	83.2	572.23	575.72	27	46	0.75	0.18	0.21	180	28.26
            'Chalk 	4	2 900 000	19 984	0.1	0.7	50.7	0.13	4.83	4.8	33.40	33.40	44	2	0.4	0.075	0.33	100	15.7
            'Diorite and Rorite 	4	28 310 000	195 060	19	130.9	25.4	0.02	133.06	134.8	925.82	923.43	26	57	0.7	0.16	0.22	185	29.045
            'Diorite  	24,440,000 	168,000 	19.6  	144.7  	25.4  	0.02  	160.46  	161.2  	1110.3  	1144.08  	35  	45  	0.8  	0.18  	0.23  	180  	27.486
            'Dolomite 	4.4 	24,490,000 	168,770 	2  	13.8  	18 	0.04 	18.05  	18.1  	124.24  	122.73  	28 	4  	0.8  	0.12  	0.28  	160  	25.12

            Dim kPaToPsf As Double = 20.885
            ' Each Case lists the rock-type indices that share one set of defaults. The table
            ' comments inside a group hold reference rows for some of its members, and the gt
            ' written matches the γ (pcf) column of one listed row, for example 170 for Granite.
            Select Case rockType
                Case 1, 22, 23
                    ' Type	E0 (psi)	E0 (kPa)	σc (ksi)	σc (MPa)	m	s	f	c (psi)	c (kPa)	φ (°)	Ko	υ	γ (pcf)	γ (kN/m3)
                    'Marble 	6.5	44,820,000 	309,130 	16  	110.3  	7 	0.01 	32.8  	33.1  	229.3  	225.25  	20  	492.25 	0.7  	0.2  	0.22  	135  	21.195
                    'Chalk 	4	2 900 000	19 984	0.1	0.7	50.7	0.13	4.83	4.8	33.40	33.40	44	2	0.4	0.075	0.33	100	15.7
                    TheRock.gt = 135
                    TheRock.v = 0.25
                    TheRock.RockStrengthModel = 1
                    ' TheRock is replaced by the returned Soil, so anything set on it after this
                    ' call is set on that result.
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    1000,
                                    2500,
                                    0.000001, 30, 40, kPaToPsf * 15, 0.7)

                Case 2, 8, 15
                    'Granite 	32	183,870,000 	1,267,550 	19.5  	134.4  	5  	0.005  	180.56  	182.1  	1247.2  	1221.10  	40 	70  	0.9  	0.26  	0.2  	170  	26.69
                    'Andesite 	56	321,790,000 	2,218,710 	18	124.1  	10	0.01 	141.68  	142.9  	978.0  	980.14  	35  	57  	0.7  	0.18  	0.2  	190  	29.83
                    'Gabbro 	68	390,700,000 	2,693,850 	22.5  	151.6  	12	0.01 	183.66  	185.2  	1269.5  	1254.91  	38  	45  	0.7  	0.22  	0.22  	175  	27.318
                    TheRock.gt = 170
                    TheRock.v = 0.22
                    TheRock.RockStrengthModel = 4
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    2500,
                                    4000,
                                    0.0000001, 40, 50, kPaToPsf * 25, 0.8)

                Case 3, 4, 5, 19
                    'Shale 	6.0 	45,820,000  	315,920 	5.6 	28.4  	9 	0.01 	41 	41.2 	288.7 	280.29 	25  	17.8 	0.3  	0.14 	0.23 	130 	22.13
                    'Mudstone 	3.4  	18,200,000  	125,480  	13	89.6  	5  	0.005  	70.18  	70.6  	486.2  	474.78  	25 	30  	0.5  	0.14  	0.24  	175  	28.5
                    'Shale (Woodbine) 	0.8  	4,340,000  	29,930 	2  	12.1  	4  	0.007 	18.78  	19  	134.3  	125.05  	21  	5  	0.2  	0.054  	0.3  	130  	22.69

                    TheRock.gt = 130
                    TheRock.v = 0.3
                    TheRock.RockStrengthModel = 0
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    500,
                                    2000,
                                    0.00001, 25, 30, kPaToPsf * 10, 0.6)

                Case 7, 20, 21
                    'Breccia 	13 	71,100,000 	489,760 	12.9  	88.9  	12	0.01 	92.39  	93.1  	641.2  	653.35  	45 	2 	0.1  	0.141  	0.23  	145  	22.62
                    'Dolomite 	4.4 	24,490,000 	168,770 	2  	13.8  	18 	0.04 	18.05  	18.1  	124.24  	122.73  	28 	4  	0.8  	0.12  	0.28  	160  	25.12
                    'Quartzite 	50 	285,000,000 	1,963,860 	20.9  	144.1  	12	0.01 	169.5  	171  	1177.7  	1165.52  	34 	58  	0.75  	0.22  	0.2  	165  	27.03
                    TheRock.gt = 145
                    TheRock.v = 0.27
                    TheRock.RockStrengthModel = 1
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    1000,
                                    3000,
                                    0.000001, 35, 45, kPaToPsf * 18, 0.7)

                Case 9, 12, 16, 27, 29  'hard massive rocks
                    'Dacite 	60 	352,910,000 	2,432,990 	11.4  	78.6  	20  	0.02 	100.19  	101.1  	695.7  	694.23  	25  	50  	0.65  	0.25  	0.2  	165  	26.9
                    'Obsidian 	35 	206,580,000 	1,423,790 	22.5  	151.7  	5  	0.005  	190.74  	192.4  	1318.0  	1278.87  	46 	50  	0.7  	0.3  	0.2  	130  	24.09 
                    TheRock.gt = 165
                    TheRock.v = 0.2
                    TheRock.RockStrengthModel = 4
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    3000,
                                    5000,
                                    0.0000001, 45, 60, kPaToPsf * 30, 0.85)

                Case 14, 18, 32, 33, 34
                    'Gneiss 	28 	160,030,000 	1,103,050 	22.6  	130.9  	28  	0.00038136 	389.6  	351.9  	2543.5  	2341.73 	50  	50  	0.75 	0.6  	0.18 	225  	34.2
                    'Diorite 	24,440,000  	168,000  	19.6  	144.7  	25.4 	0.02  	160.46 	161.2  	1110.3  	1144.08  	35 	45  	0.8  	0.18  	0.23  	180  	27.486
                    TheRock.gt = 180
                    TheRock.v = 0.18
                    TheRock.RockStrengthModel = 1
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    4000,
                                    6000,
                                    0.00000001, 50, 65, kPaToPsf * 35, 0.9)

                Case 6, 24, 25, 26
                    'Phyllite 	10.6 	96,840,000  	667,580 	4  	27.8  	16	0.02 	71.82  	72 	503.97 	485.16 	22  	37  	0.65  	0.16  	0.22 	160  	25.6
                    'Schist (Green Ventura) 	55.6  	322,350,000  	2,222,580  	33.5  	231  	16  	0.02 	249.42 	251.9 	1733.8  	1682.71  	57 	63  	1.2  	0.19  	0.18  	170  	25.8
                    'Pillow Basalt 	41.1  	238,380,000  	1,643,010 	32.5  	224.2  	19	0.02 	211.91  	214  	1470.9 	1441.20  	55  	45  	0.6  	0.13  	0.16 	65 	10.22
                    TheRock.gt = 160
                    TheRock.v = 0.23
                    TheRock.RockStrengthModel = 4
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    2000,
                                    4000,
                                    0.0000001, 35, 45, kPaToPsf * 20, 0.75)

                ' Types 35 and 36 have no name in GetRockTypeName, so they keep the "Unknown Rock
                ' Type" description set before the Select.
                Case 35 'Pentadotite (ultra hard massive)

                    TheRock.gt = 175
                    TheRock.v = 0.22
                    TheRock.RockStrengthModel = 4
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    3000,
                                    4500,
                                    0.0000001, 42, 55, kPaToPsf * 28, 0.85)
                Case 36 'Generic Soil
                    TheRock.gt = 140
                    TheRock.v = 0.22
                    TheRock.RockStrengthModel = 4
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    1000,
                                    3500,
                                    0.0000001, 30, 40, kPaToPsf * 15, 0.85)
                ' Types that belong to no group land here, among them -1, 0, 10, 11, 13, 17, 28,
                ' 30 and 31, so their name from GetRockTypeName is replaced. This branch does not
                ' set RockStrengthModel, and it passes 15 as given rather than multiplied by
                ' kPaToPsf.
                Case Else
                    TheRock.Description = "Unknown Rock Type"
                    TheRock.gt = 140
                    TheRock.v = 0.18
                    TheRock = AssignStrengthParameters(TheRock, strength,
                                    1000,
                                    3000,
                                    0.000001, 30, 40, 15, 0.7)
            End Select
            ' With the default argument of 0, every call ends with RockStrengthModel set to 0,
            ' overriding the group's choice. Only a negative PreferredRockStrengthModel keeps the
            ' model set by the Case, or in Case Else whatever the new Soil started with.
            If PreferredRockStrengthModel >= 0 Then TheRock.RockStrengthModel = PreferredRockStrengthModel

            ' Rounding applies to every non-negative rockType, so -1 keeps unrounded values.
            ' Math.Round without a mode rounds halves to even, so an E of 2500.5 becomes 2500 and
            ' 2501.5 becomes 2502.
            If rockType >= 0 Then
                'invoke precision settings here - as long as rocktype is not to be customized
                TheRock.E = Math.Round(TheRock.E, 0)
                TheRock.c = Math.Round(TheRock.c, 0)
                TheRock.FR = Math.Round(TheRock.FR, 1)
                TheRock.Bond = Math.Round(TheRock.Bond, 0)
            End If


            ' Everything from here reads the rounded FR and Bond, so the derived coefficients and
            ' bond values agree with the rounded fields.
            TheRock.gd = TheRock.gt 'unit weight
            TheRock.BondConcreteWalls = TheRock.Bond 'bond concrete walls
            TheRock.BondNails = 0.5 * TheRock.Bond 'bond nails is half of the concrete value if no better data
            TheRock.nOCR = 1 'jacky formula exponent
            ' FR goes through ToRadians before Sin, so FR = 30 gives KoNC = 0.5.
            TheRock.KoNC = (1 - Math.Sin(ToRadians(TheRock.FR))) '1-sin phi
            ' Both Rankine functions get the same False argument, and the copies that follow make
            ' the CV and P pairs start out equal.
            TheRock.KaP = MODsoils.Rankine_Ka(TheRock.FR, False)
            TheRock.KpP = MODsoils.Rankine_Kp(TheRock.FR, False)
            TheRock.KaCV = TheRock.KaP 'copy to active
            TheRock.KpCV = TheRock.KpP 'copy to passive
            TheRock.rEur = 2 'Eur/E modulus
            TheRock.OCR = 1
            ' Conversion runs last, so every field set above, including the derived ones, is
            ' converted in a single pass from UnitSystem 1 into the project's system. For
            ' UnitSystem 1 the values are returned as set.
            If MyI.UnitSystem <> 1 Then
                ModifyUnits_Soil(TheRock, ModMain.DetermineUnitConvertor(1, MyI.UnitSystem), True)
            End If
            Return TheRock
        End Function


    End Class
End Module
