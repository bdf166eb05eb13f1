''' <summary>
''' Keeps a shared list of timber design-code presets and checks timber posts and piles under
''' combined axial load, bending and shear. SetUpTimberDesignCodes fills TimberCodes through
''' SetDefaultCodes, and the chosen TimberDesignCode supplies the resistance factors that
''' TimberPileSTRdesign reads. AnalyzePost unpacks a section and passes it to Analyze. Analyze
''' factors the material strengths, applies size and temporary-overstress factors, builds axial,
''' bending and shear capacities, runs an interaction check and writes ratios and capacities into a
''' BeamCheckData. Optimize runs that analysis on every candidate section, keeps those whose ratio
''' lies in (0, 1], sorts them, may let the user pick one, and returns a list index or -1.
''' </summary>
Module MOD_TimberDesign
    ''' <summary>
    ''' SetDefaultCodes fixes the order of this list, so each preset's index equals the matching
    ''' CODE_ constant: 0 is the allowable-stress preset, 1 and 3 are the two LRFD presets, and 2 is
    ''' the NYC DEP preset.
    ''' </summary>
    Public TimberCodes As New List(Of TimberDesignCode)
    Public Sub SetUpTimberDesignCodes()
        ' This instance exists only because SetDefaultCodes is an instance method; it is not
        ' itself added to the list.
        Dim TCODE As New TimberDesignCode
        TCODE.SetDefaultCodes(TimberCodes)
    End Sub
    ''' <summary>
    ''' Holds one set of resistance multipliers together with a display name and the
    ''' temporary-overstress settings. Optimize multiplies stress ratios by FS_LL only when
    ''' IsService is False.
    ''' </summary>
    Public Class TimberDesignCode
        Public IsService As Boolean
        Public Name As String
        ''' <summary>
        ''' Analyze and ReturnFb multiply the material strengths Fb, Fc, Fv and Ft(0) by PHI_B,
        ''' PHI_C, PHI_V and PHI_T respectively.
        ''' </summary>
        Public PHI_B As Double
        Public PHI_C As Double
        Public PHI_Cp As Double
        Public PHI_V As Double
        Public PHI_T As Double
        Public PHI_PILEDRIVE As Double
        Public PHI_CON As Double

        ''' <summary>
        ''' When this is True, Analyze multiplies the bending, shear and tension strengths of a
        ''' temporary member that is not in compression by OverStressTemp. Among the presets here,
        ''' only SetServiceNYCDEP turns it on, so a 0.34 bending factor acts as about 0.453.
        ''' </summary>
        Public HasOverStressForTemp As Boolean
        Public OverStressTemp As Double

        ''' <summary>
        ''' Each value equals the position of the matching preset in the list built by
        ''' SetDefaultCodes.
        ''' </summary>
        Public Const CODE_Allowable As Integer = 0
        Public Const CODE_AASHTO_LRFD6 As Integer = 1
        Public Const CODE_NYCDEP As Integer = 2
        Public Const CODE_AASHTO_LRFD9 As Integer = 3

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Clears the list first and then appends four new presets in a fixed order. Calling it
        ''' again therefore still leaves exactly four entries.
        ''' </summary>
        Sub SetDefaultCodes(ByRef T As List(Of TimberDesignCode))
            T.Clear()
            Dim P As New TimberDesignCode()
            P.SetService()
            T.Add(P)
            Dim P1 As New TimberDesignCode()
            P1.SetAASHTO_LRFD6()
            T.Add(P1)
            Dim P2 As New TimberDesignCode()
            P2.SetServiceNYCDEP()
            T.Add(P2)
            Dim P3 As New TimberDesignCode()
            P3.SetAASHTO_LRFD9th()
            T.Add(P3)
        End Sub
        ''' <summary>
        ''' The factors here are identical to those in SetAASHTO_LRFD9th, so the two presets differ
        ''' only in Name. Because IsService is False, Optimize scales the stress ratios by FS_LL.
        ''' </summary>
        Public Sub SetAASHTO_LRFD6()
            IsService = False
            Name = "AASHTO LRFD 8th"
            PHI_B = 0.85
            PHI_V = 0.75
            PHI_C = 0.9
            PHI_Cp = 0.9
            PHI_T = 0.8
            PHI_PILEDRIVE = 1.15
            PHI_CON = 0.65
        End Sub
        ''' <summary>
        ''' Name is assigned twice, and the second assignment wins. It is built from the rounded
        ''' factors, giving "Service, " followed by GREEK_PHI, "c.=0.18, ", GREEK_PHI and "b.=0.34".
        ''' </summary>
        Sub SetService()
            IsService = True
            Name = "NWS all."
            PHI_B = Math.Round(0.34, 3)
            PHI_V = Math.Round(0.3, 3)
            PHI_C = Math.Round(0.18, 3)
            ' 3/7 is about 0.42857, which rounds to 0.429.
            PHI_Cp = Math.Round(3 / 7, 3)
            PHI_T = Math.Round(0.32, 3)
            PHI_PILEDRIVE = 1.15
            PHI_CON = Math.Round(0.26, 3)
            Name = "Service, " & GREEK_PHI & "c." & "=" & CStr(PHI_C) & ", " & GREEK_PHI & "b." & "=" & CStr(PHI_B)
        End Sub
        ''' <summary>
        ''' Uses the same factors as SetService except PHI_Cp, and also turns on the temporary
        ''' overstress. The name is built from the rounded factors in the same way.
        ''' </summary>
        Sub SetServiceNYCDEP()
            IsService = True
            PHI_B = Math.Round(0.34, 3)
            PHI_V = Math.Round(0.3, 3)
            PHI_C = Math.Round(0.18, 3)
            ' 1/4.6667 is about 0.2143, which rounds to 0.214.
            PHI_Cp = Math.Round(1 / 4.66666666666667, 3)
            PHI_T = Math.Round(0.32, 3)
            PHI_PILEDRIVE = 1.15
            PHI_CON = Math.Round(0.26, 3)
            Name = "NYC DEP, " & GREEK_PHI & "c." & "=" & CStr(PHI_C) & ", " & GREEK_PHI & "b." & "=" & CStr(PHI_B)

            HasOverStressForTemp = True
            ' Gives a multiplier of about 1.333, which Analyze applies to the bending, shear and
            ' tension strengths.
            OverStressTemp = 4 / 3
        End Sub
        Public Sub SetAASHTO_LRFD9th()
            IsService = False
            Name = "AASHTO LRFD 9th"
            PHI_B = 0.85
            PHI_V = 0.75
            PHI_C = 0.9
            PHI_Cp = 0.9
            PHI_T = 0.8
            PHI_PILEDRIVE = 1.15
            PHI_CON = 0.65
        End Sub
    End Class
    ''' <summary>
    ''' Holds no state; every method works only on its arguments. The integer constants select
    ''' section type, grade and wood species in the factor lookups. The ProjectInfo2 factors ConvFY,
    ''' ConvLD and ConvDX are applied at fixed points so that capacities come out in the project's
    ''' units.
    ''' </summary>
    Public Class TimberPileSTRdesign
        Public Const SectionType_RoundPile As Integer = 0
        Public Const SectionType_RectSawn As Integer = 1
        Public Const SectionType_RectMEL As Integer = 2
        Public Const SectionType_RectMSR As Integer = 3
        Public Const SectionType_RectGlulam As Integer = 4

        Public Const GradeType_SelectStructural As Integer = 0
        Public Const GradeType_No1 As Integer = 1
        Public Const GradeType_No2 As Integer = 2

        Public Const WoodType_General As Integer = 0
        Public Const WoodType_SouthernPine As Integer = 1
        Public Const WoodType_MixedSouthernPine As Integer = 2

        Public Function AAHSTO_Ckf() As Double
            'slope of the linear elastic part of the column stability curve for all timber members at temperatures up to 100F.
            Return 1
        End Function
        Public Function AASHTO_Cm() As Double
            'Note, for Lumber, Sawn Timber (WoodType_General) Cm=1. assuming no wet work
            Return 1
        End Function
        ''' <summary>
        ''' Returns 1 whatever the section.
        ''' </summary>
        Public Function AASHTO_Cf() As Double
            'size factor and are discussed in 11.5.4 and Art. 11.5.7

            Return 1
        End Function
        ''' <summary>
        ''' Only limit states 1 and 4 reduce the factor: 1 gives 0.8 and 4 gives 0.6.
        ''' </summary>
        Public Function AASHTO_Clambda(ByRef LimitState As Integer) As Double
            'time effect factor for the applicable limit state.
            Dim Clambda As Double = 1
            ' Limit states 2, 3 and 5, and any value outside 1 to 5, give 1.
            If LimitState = 1 Then
                'str1
                Clambda = 0.8
            ElseIf LimitState = 2 Then
                'EXT
                Clambda = 1
            ElseIf LimitState = 3 Then
                'STR II
                Clambda = 1
            ElseIf LimitState = 4 Then
                '1.3.4 Temporary Wood Construction Loads
                Clambda = 0.6
            ElseIf LimitState = 5 Then
                'STR I
                Clambda = 1
            End If
            Return Clambda
        End Function
        ''' <summary>
        ''' Multiplies area by shear strength and divides by 1.5 for every section type, round piles
        ''' included. For example, Av=100 and fv=0.3 give 20 before the ConvFY scaling.
        ''' </summary>
        Public Function Vn(ByRef Av As Double, ByRef fv As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Return Av * fv * MyI.ConvFY / 1.5
        End Function
        ''' <summary>
        ''' Multiplies section modulus by bending strength, then scales by ConvFY and divides by
        ''' ConvLD to give a moment in project units.
        ''' </summary>
        Public Function Mn_Section(ByRef Sxx As Double, ByRef fb As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Return Sxx * fb * MyI.ConvFY / (MyI.ConvLD)
        End Function
        ''' <summary>
        ''' Reduces the bending capacity by a lateral stability factor CL. Le is really a
        ''' slenderness ratio sqrt(L*ConvLD*d/b²), capped at 50, and it sets Fbe = Kbe*E/Le². With
        ''' BB = Fbe/fb = 1, CL = 2/1.9 - sqrt(4/3.61 - 1/0.95), which is about 1.0526 - 0.2354 =
        ''' 0.817. Analyze always passes a length of at least 0.1, so Le is never zero here.
        ''' </summary>
        Public Function AASHTO_MnB_Rect(ByRef Selastic As Double, ByRef fb As Double, ByRef d As Double, ByRef b As Double, ByRef LeFeetOrM As Double, ByRef E As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByRef Kbe As Double = 0.76) As Double
            'specifies how to calcualte L_E of Section. For sawn lumber the factors used in 4.4.2.2.2.i are used.
            Dim Le As Double
            Le = Math.Min(Math.Sqrt(LeFeetOrM * MyI.ConvLD * d / (b ^ 2)), 50)
            Dim Fbe As Double = Kbe * E / (Le ^ 2)
            Dim BB As Double = Fbe / fb
            Dim CL As Double = (1 + BB) / 1.9 - Math.Sqrt(((1 + BB) ^ 2) / (3.61) - BB / (0.95))
            ' When depth does not exceed breadth, no stability reduction applies.
            If d <= b Then CL = 1
            Return fb * Selastic * CL * MyI.ConvFY / MyI.ConvLD
        End Function

        ''' <summary>
        ''' d must be the dimension the member buckles across. Analyze calls this once with d and
        ''' LeX and once with b and LeY, and keeps the smaller result.
        ''' </summary>
        Public Function PnRect(ByRef Asection As Double, ByRef Fc As Double, ByRef E As Double, ByRef d As Double, Le As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef kCE As Double, ByRef c As Double) As Double
            'section type for sawn lumber except pile
            Dim Cp As Double
            Cp = AASHTO_Cp(Fc, kCE, E, d, Le, MyI, c)
            Return Pn(Asection, Fc, MyI, Cp)
        End Function
        ''' <summary>
        ''' Unknown section types fall back to the sawn-lumber value 0.52.
        ''' </summary>
        Function ReturnKce(ByRef MySecType As Integer) As Double
            Select Case MySecType
                Case SectionType_RoundPile, SectionType_RectGlulam
                    Return 0.76
                Case SectionType_RectSawn
                    Return 0.52
                Case SectionType_RectMEL
                    Return 0.67
                Case SectionType_RectMSR
                    Return 0.73
                Case Else
                    Return 0.52
            End Select
        End Function
        ''' <summary>
        ''' Unknown section types fall back to the sawn-lumber value 0.76.
        ''' </summary>
        Function ReturnKbe(ByRef MySecType As Integer) As Double
            Select Case MySecType
                Case SectionType_RoundPile, SectionType_RectGlulam
                    Return 1.1
                Case SectionType_RectSawn
                    Return 0.76
                Case SectionType_RectMEL
                    Return 0.98
                Case SectionType_RectMSR
                    Return 1.06
                Case Else
                    Return 0.76
            End Select
        End Function
        ''' <summary>
        ''' Gives c = 0.85 for round piles, 0.9 for glulam, and 0.8 for every other type.
        ''' </summary>
        Function ReturnC(ByRef MySecType As Integer) As Double
            Select Case MySecType
                Case SectionType_RoundPile
                    Return 0.85
                Case SectionType_RectGlulam
                    Return 0.9
                Case Else
                    Return 0.8
            End Select
        End Function
        ''' <summary>
        ''' Hard-codes c=0.85 and KcE=0.76, the same values ReturnC and ReturnKce give for a round
        ''' pile. d is the diameter.
        ''' </summary>
        Public Function PnPile(ByRef Asection As Double, ByRef Fc As Double, ByRef E As Double, ByRef d As Double, Le As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Ce As Double = 0.85
            Dim KcE As Double = 0.76
            Dim Cp As Double
            Cp = AASHTO_Cp(Fc, KcE, E, d, Le, MyI, Ce)
            Return Pn(Asection, Fc, MyI, Cp)
        End Function
        ''' <summary>
        ''' For example, A=100, Fc=1.0 and Cp=0.5 give 50 before the ConvFY scaling.
        ''' </summary>
        Public Function Pn(ByRef Asection As Double, ByRef Fc As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Cp As Double) As Double
            'Cp As Double ByRef Asection is the area of the section as defined in Art. 11.5
            'longitudinal buckling factor for axially loaded, intermediate solid and stress-laminated wood column determined as defined in Art. 11.5.3.2 (Equation 11.5.3.2-1)
            Return Asection * Fc * Cp * (MyI.ConvFY)
            'compressive strength of the member. Compressive strength Pn shall be determined as follows:
        End Function
        ''' <summary>
        ''' A zero length is replaced by 0.0001 so that AASHTO_FcE does not divide by zero. Le is
        ''' ByVal, so the caller's value is unchanged. Because Bcomp is capped at 1, for c=0.8 and
        ''' Bcomp=1 the result is 2/1.6 - sqrt(1.5625 - 1.25), which is about 1.25 - 0.559 = 0.691.
        ''' </summary>
        Public Function AASHTO_Cp(ByRef Fc As Double, ByRef KcE As Double, ByRef E As Double, ByRef d As Double, Le As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef c As Double) As Double
            'c as defined  in Art. 11.5.3.2; LRFD ADD 4.4.2.3.2 c=0.8 formo8n sawn wooad
            'Kc as defined  in Art. 11.5.2.4
            If Le = 0 Then Le = 0.0001
            Dim Fce As Double, Bcomp As Double
            Fce = AASHTO_FcE(KcE, E, d, Le, MyI)
            Bcomp = AASHTO_Bcomp(Fce, Fc)
            Return Math.Min(((1 + Bcomp) / (2 * c)) - Math.Sqrt(((1 + Bcomp) / (2 * c)) ^ 2 - Bcomp / c), 1)
        End Function
        ''' <summary>
        ''' Only d is scaled by ConvDX, so Le must already be in matching units. For example,
        ''' KcE=0.52, E=1600, d=10 and Le=200 give 0.52*1600*100/40000 = 2.08.
        ''' </summary>
        Public Function AASHTO_FcE(ByRef KcE As Double, ByRef E As Double, ByRef d As Double, ByRef Le As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'The modulus of elasticity shall be reduced by the factors to account for material variability and 
            'wet service condition, as defined in Art. 11.5.2.5. Moreover, this reduced modulus may be further 
            'modified by the slenderness ratio SR. d or b is either the largest or smaller one of the dimensions 
            'of the rectangular cross-section, depending on the unsupported length and orientation of the cross-section
            Return KcE * E * ((d * MyI.ConvDX) ^ 2) / (Le ^ 2)
        End Function
        ''' <summary>
        ''' Caps the ratio at 1, so an Euler stress above Fc is treated as equal to Fc.
        ''' </summary>
        Private Function AASHTO_Bcomp(ByRef Fce As Double, ByRef Fc As Double) As Double
            'Bcomp shall not be taken as larger than 1.0
            Return Math.Min(Fce / Fc, 1)
        End Function
        ''' <summary>
        ''' For example, Lx*ConvLD=100, d=12 and b=4 give sqrt(100*12/16), about 8.66.
        ''' </summary>
        Public Function AASHTO_Rbx(ByRef Lx As Double, ByRef d As Double, ByRef b As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'Rbx=slenderness ratio for buckling about the X coordinate (longer direction) length (in.) 
            'limited to a max Rb value of 50.
            'F1203 specifies At design, Rbx and Rby for both pile and sawn shall not exceed 50
            Return Math.Min(Math.Sqrt(Lx * MyI.ConvLD * d / (b ^ 2)), 50)
        End Function
        ''' <summary>
        ''' Same as AASHTO_Rbx but with b and d swapped in the ratio.
        ''' </summary>
        Public Function AASHTO_Rby(ByRef Ly As Double, ByRef d As Double, ByRef b As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'Rbx=slenderness ratio for buckling about the Y coordinate (smaller direction) length (in.) 
            'limited to a max Rb value of 50.
            'F1203 specifies At design, Rbx and Rby for both pile and sawn shall not exceed 50
            Return Math.Min(Math.Sqrt(Ly * MyI.ConvLD * b / (d ^ 2)), 50)
        End Function
        ''' <summary>
        ''' No stability factor is applied in tension; the capacity is simply area times factored
        ''' tension strength.
        ''' </summary>
        Function PnTension(ByRef Asection As Double, ByRef Ft As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'Axially Loaded Tension Members
            Return Asection * Ft * MyI.ConvFY
        End Function
        ''' <summary>
        ''' Takes the effective lengths from BC.Lx and BC.Ly. Wide-face loading is always passed as
        ''' False.
        ''' </summary>
        Public Sub AnalyzePost(ByRef SEC As TimberSection, ByRef MyL As BeamLoad, ByRef BC As SteelBeamXml.BeamCheckData, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MAT As MaterialRoutines.Material, ByRef TC As TimberDesignCode, ByRef IsCompMember As Boolean, ByRef IsTempMember As Boolean)
            Analyze(SEC.Depth, SEC.Area, BC.Lx, MyL, BC, MyI, MAT, TC, SEC.Breadth, SEC.SectionType, BC.Ly, IsCompMember, IsTempMember, False, SEC.GradeType, SEC.WoodType)
        End Sub
        ''' <summary>
        ''' Repeats the bending-strength steps of Analyze, so the two must be changed together. For
        ''' example, Fb=2.0 with PHI_B=0.34 gives 0.68. With Cf=1, a temporary non-compression
        ''' member under the NYC DEP preset gets about 0.907.
        ''' </summary>
        Public Function ReturnFb(ByRef d As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MAT As MaterialRoutines.Material, ByRef TC As TimberDesignCode, ByRef b As Double, ByRef SectionType As Integer, ByVal IsCompressionMember As Boolean, ByVal IsTempMember As Boolean, Optional ByVal WideFaceLoading As Boolean = False, Optional ByVal GradeType As Integer = GradeType_SelectStructural, Optional ByVal WoodType As Integer = WoodType_General)
            Dim FBx As Double
            FBx = MAT.Fb * TC.PHI_B
            Dim CKF1 As Double, CKF2 As Double, Fbo As Double, Cf_Fb As Double
            CKF1 = Ckf_Flexure()
            CKF2 = Ckf_Comp()
            Fbo = FBx / CKF1
            Cf_Fb = Cf_SizeEffectFactorFbo(d, b, GradeType, WideFaceLoading, Fbo, MyI, WoodType)
            If SectionType = SectionType_RoundPile Then Cf_Fb = 1
            FBx *= Cf_Fb
            If IsTempMember And Not IsCompressionMember Then
                If TC.HasOverStressForTemp Then
                    FBx *= TC.OverStressTemp
                End If
            End If
            Return FBx
        End Function
        ''' <summary>
        ''' Shear strength gets no size factor, and compression strength gets no temporary
        ''' overstress. BC receives the combined ratio, the shear ratio, the axial capacity and the
        ''' remaining moment capacities.
        ''' </summary>
        Public Sub Analyze(ByRef d As Double, ByRef Asection As Double, ByRef LeX As Double, ByRef MyL As BeamLoad, ByRef BC As SteelBeamXml.BeamCheckData, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MAT As MaterialRoutines.Material, ByRef TC As TimberDesignCode, ByRef b As Double, ByRef SectionType As Integer, ByRef LeY As Double, ByVal IsCompressionMember As Boolean, ByVal IsTempMember As Boolean, Optional ByVal WideFaceLoading As Boolean = False, Optional ByVal GradeType As Integer = GradeType_SelectStructural, Optional ByVal WoodType As Integer = WoodType_General)
            Dim FBx As Double, Fcx As Double, Fvx As Double, Ftx As Double
            FBx = MAT.Fb * TC.PHI_B
            Fcx = MAT.Fc * TC.PHI_C
            Fvx = MAT.Fv * TC.PHI_V
            ' Only the first entry of the material's Ft array is used.
            Ftx = MAT.Ft(0) * TC.PHI_T
            Dim CKF1 As Double, CKF2 As Double, Fbo As Double
            Dim E As Double
            Dim Cf_Fb As Double, Cf_Fc As Double, Cf_Ft As Double
            CKF1 = Ckf_Flexure()
            CKF2 = Ckf_Comp()
            ' Fbo is bending strength after PHI_B, divided by the Ckf_Flexure constant, and is
            ' handed to the three size-effect functions.
            Fbo = FBx / CKF1
            E = MAT.E
            'Note for Cf_SizeEffectFactorFbo see 4.4.5b.4.b (LRFD 2007 ADD) 
            Cf_Fb = Cf_SizeEffectFactorFbo(d, b, GradeType, WideFaceLoading, Fbo, MyI, WoodType)
            ' The compression and tension size factors are applied to round piles as well; only
            ' the bending factor is reset for piles below.
            Cf_Fc = Cf_SizeEffectFactorFco(d, b, GradeType, WideFaceLoading, Fbo, MyI, WoodType)
            Cf_Ft = Cf_SizeEffectFactorFto(d, b, GradeType, WideFaceLoading, Fbo, MyI, WoodType)
            If SectionType = SectionType_RoundPile Then Cf_Fb = 1
            FBx *= Cf_Fb
            Fcx *= Cf_Fc
            Ftx *= Cf_Ft
            If IsTempMember And Not IsCompressionMember Then
                If TC.HasOverStressForTemp Then
                    FBx *= TC.OverStressTemp
                    Fvx *= TC.OverStressTemp
                    Ftx *= TC.OverStressTemp
                End If
            End If
            Dim Kce As Double, Cc As Double, Pcapx As Double, Pcapy As Double
            Kce = ReturnKce(SectionType)
            Cc = ReturnC(SectionType)
            ' Zero or positive axial force is treated as compression; negative axial force is
            ' treated as tension.
            If MyL.AxialForce >= 0 Then
                If SectionType = SectionType_RoundPile Then
                    ' A pile gets a single buckling capacity, using its diameter and the longer of
                    ' the two effective lengths.
                    Pcapx = PnPile(Asection, Fcx, E, d, Math.Max(LeX, LeY), MyI)
                Else
                    Dim Pcapx1 As Double, Pcapy1 As Double

                    Pcapx1 = PnRect(Asection, Fcx, E, d, LeX, MyI, Kce, Cc)
                    Pcapy1 = PnRect(Asection, Fcx, E, b, LeY, MyI, Kce, Cc)

                    ' The smaller of the two axis capacities governs. For example, 400 about x and
                    ' 250 about y store 250.
                    Pcapx = Math.Min(Pcapx1, Pcapy1)
                End If
            Else
                ' For tension, Pcapx holds the tension capacity, and that value is what ends up in
                ' BC.Pa.
                Pcapx = PnTension(Asection, Ftx, MyI)
            End If
            Dim Mux As Double, Muy As Double, Pur As Double, Muur As Double, ShearForce As Double, Vnx As Double
            Dim Mcap As Double, sTRESSchECK As Double, Mcapy As Double

            Dim S_Section_XX As Double, S_Section_YY As Double, Fce As Double, Fcey As Double
            If SectionType = SectionType_RoundPile Then
                ' Section modulus of a solid circle. For example, d=12 gives about 169.6.
                S_Section_XX = Math.PI * (d ^ 3) / 32
                Mux = Mn_Section(S_Section_XX, FBx, MyI)
                Muur = Mux
                Dim MuRxy As Double
                ' Adds |Offset| to |MomentX| and |Spacing| to |MomentY|, then combines the two
                ' totals as a vector. For example, totals of 3 and 4 give 5.
                MuRxy = Math.Sqrt((Math.Abs(MyL.Offset) + Math.Abs(MyL.MomentX)) ^ 2 + (Math.Abs(MyL.MomentY) + Math.Abs(MyL.Spacing)) ^ 2)
                If MyL.AxialForce < 0 Then
                    ' The same capacity is passed as both Mr and Mrr.
                    sTRESSchECK = AASHTO_STR_CHECK_TENSION(d, MyL.AxialForce, MuRxy, Pcapx, Mux, Muur, MyI, Mcap)
                Else
                    ' The Euler stress uses LeX only, with a floor of 0.1, while Pcapx used the
                    ' longer of LeX and LeY.
                    Fce = AASHTO_FcE(Kce, E, d, Math.Max(LeX, 0.1), MyI)
                    sTRESSchECK = AASHTO_STR_CHECK_COMP(MyL.AxialForce, MuRxy, Pcapx, Mux, Fce, Asection, MyI, Mcap)
                End If
                ' Resultant of the two shear components. For example, 3 and 4 give 5.
                ShearForce = Math.Sqrt(MyL.ShearX ^ 2 + MyL.ShearY ^ 2)
                Vnx = Vn(Asection, Fvx, MyI)
                BC.StressCheckV = ShearForce / Vnx
                BC.VcapXX = Vnx
                BC.VcapYY = Vnx
                ' A circle is symmetric, so the y moment capacity copies the x value.
                Mcapy = Mcap

            Else
                ' Elastic section moduli about each axis. For example, b=4 and d=12 give 96 about
                ' x and 32 about y.
                S_Section_XX = b * (d ^ 2) / 6
                S_Section_YY = d * (b ^ 2) / 6
                Muur = Mn_Section(S_Section_XX, FBx, MyI)
                Dim Muury As Double
                Muury = Mn_Section(S_Section_YY, FBx, MyI)
                Mux = Muur
                Muy = Muury
                ' The 0.1 floor keeps the Euler stress finite when a length is zero.
                Fce = AASHTO_FcE(Kce, E, d, Math.Max(LeX, 0.1), MyI)
                Fcey = AASHTO_FcE(Kce, E, b, Math.Max(LeY, 0.1), MyI)
                If MyL.AxialForce < 0 Then
                    sTRESSchECK = AASHTO_STR_CHECK_TENSION_RECT(d, b, MyL.AxialForce, Math.Abs(MyL.Offset) + Math.Abs(MyL.MomentX), Math.Abs(MyL.Spacing) + Math.Abs(MyL.MomentY), Pcapx, Muur, Mux, Muury, Muy, MyI, Mcap, Mcapy)
                Else
                    Dim KbeP As Double = ReturnKbe(SectionType)
                    ' Lateral-stability moment capacities about both axes; the smaller one feeds
                    ' the biaxial compression check.
                    Dim MrxB As Double = AASHTO_MnB_Rect(S_Section_XX, FBx, d, b, Math.Max(LeX, 0.1), E, MyI, KbeP)
                    Dim MryB As Double = AASHTO_MnB_Rect(S_Section_YY, FBx, b, d, Math.Max(LeY, 0.1), E, MyI, KbeP)
                    Dim MrxBE As Double = Math.Min(MrxB, MryB)
                    sTRESSchECK = AASHTO_STR_CHECK_COMP_RECT(MyL.AxialForce, Math.Abs(MyL.Offset) + Math.Abs(MyL.MomentX), Math.Abs(MyL.Spacing) + Math.Abs(MyL.MomentY), Pcapx, Muur, Muury, Fce, Asection, Fcey, MyI, Mcap, Mcapy, MrxBE)
                End If
                If sTRESSchECK > 1 Then
                    BC.MaX = Muur
                    BC.MaY = Muury
                End If
                ShearForce = Math.Sqrt(MyL.ShearX ^ 2 + MyL.ShearY ^ 2)
                Vnx = Vn(Asection, Fvx, MyI)
                BC.StressCheckV = ShearForce / Vnx
                BC.VcapXX = Vnx
                BC.VcapYY = Vnx
            End If
            ' BC.MaX and BC.MaY receive the remaining moment capacities that the check functions
            ' return under the current axial load.
            BC.StressCheck = sTRESSchECK
            BC.Pa = Pcapx
            BC.MaX = Mcap
            BC.MaY = Mcapy
        End Sub
        ''' <summary>
        ''' The result is the larger of two ratios. The first is |Pu|/Pr + Mu/Mr. The second is (Mu
        ''' - d*Pu/6)/Mrr, and since Pu is negative, this adds |Pu|*d/6 to the moment. For example,
        ''' Pu=-10, Pr=100, Mu=20, Mr=Mrr=100 and d=12 give ratios 0.3 and 0.4, so the result is
        ''' 0.4.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_TENSION(ByRef d As Double, ByRef Pu As Double, ByRef Mu As Double, ByRef Pr As Double, ByRef Mr As Double, ByRef Mrr As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Mcap As Double) As Double
            Dim stRESSchECK As Double, Mcap1 As Double, Mcap2 As Double
            stRESSchECK = (Math.Abs(Pu) / Pr) + (Mu / Mr)
            Mcap1 = (1 - (Math.Abs(Pu) / Pr)) * Mr
            Mcap2 = Math.Max((Mu - (d * MyI.ConvDX * Pu / 6)) / Mrr, 0)

            Dim Mcapc As Double = Mrr + d * MyI.ConvDX * Pu / 6

            AASHTO_STR_CHECK_TENSION = Math.Max(stRESSchECK, Mcap2)
            Mcap = Mcap1
            ' When the second ratio governs, the remaining moment is Mrr + d*Pu/6. In the example
            ' above that is 100 - 20 = 80. The value is floored at 0.
            If Mcap2 > stRESSchECK Then Mcap = Mcapc
            Mcap = Math.Max(Mcap, 0)
        End Function
        ''' <summary>
        ''' The moment is magnified by 1/(1 - Pu/(Fce*A*ConvFY)). For example, Pu=50, Pr=100,
        ''' Fce*A=200, Mu=30 and Mr=100 give 0.25 + 30/75 = 0.65. The remaining moment is 0.75*75 =
        ''' 56.25, floored at 0.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_COMP(ByRef Pu As Double, ByRef Mu As Double, ByRef Pr As Double, ByRef Mr As Double, ByRef Fce As Double, ByRef Asection As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Mcap As Double) As Double
            AASHTO_STR_CHECK_COMP = (((Pu / Pr) ^ 2) + (Mu / (Mr * (1 - Pu / (Fce * Asection * MyI.ConvFY)))))
            Mcap = (1 - (Pu / Pr) ^ 2) * (Mr * (1 - Pu / (Fce * Asection * MyI.ConvFY)))
            Mcap = Math.Max(Mcap, 0)
        End Function
        ''' <summary>
        ''' Extends the check to two axes, magnifying each moment with that axis's Euler stress. The
        ''' y term is further reduced by (MuX/MrxBE)². With Pu=0 the check becomes MuX/MrX +
        ''' MuY/(MrY*(1-(MuX/MrxBE)²)). McapX and McapY are each what remains for one axis after the
        ''' axial term and the other axis's term.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_COMP_RECT(ByRef Pu As Double, ByRef MuX As Double, ByRef MuY As Double, ByRef Pr As Double, ByRef MrX As Double, ByRef MrY As Double, ByRef FceX As Double, ByRef Asection As Double, ByRef FceY As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef McapX As Double, ByRef McapY As Double, ByRef MrxBE As Double) As Double
            AASHTO_STR_CHECK_COMP_RECT = (((Pu / Pr) ^ 2)) + (MuX / (MrX * (1 - Pu / (FceX * Asection * MyI.ConvFY)))) + MuY / (MrY * (1 - Pu / (FceY * Asection * MyI.ConvFY) - (MuX / MrxBE) ^ 2))
            McapX = (1 - (Pu / Pr) ^ 2 - MuY / (MrY * (1 - Pu / (FceY * Asection * MyI.ConvFY)))) * (MrX * (1 - Pu / (FceX * Asection * MyI.ConvFY)))
            McapX = Math.Max(McapX, 0)

            McapY = (1 - (Pu / Pr) ^ 2 - MuX / (MrX * (1 - Pu / (FceX * Asection * MyI.ConvFY)))) * (MrY * (1 - Pu / (FceY * Asection * MyI.ConvFY)))
            McapY = Math.Max(McapY, 0)
        End Function
        Public Function AASHTO_STR_CHECK_TENSION_RECT(ByRef d As Double, ByRef b As Double, ByRef Pu As Double, ByRef MuX As Double, ByRef MuY As Double, ByRef Pr As Double, ByRef MrX As Double, ByRef MrrX As Double, ByRef MrY As Double, ByRef MrrY As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef McapX As Double, ByRef McapY As Double) As Double
            Dim stRESSchECK As Double, Mcapx1 As Double, Mcapx2 As Double, BETA As Double
            ' When MuY is zero, BETA stays 0, so only the d term below contributes.
            If MuY <> 0 Then BETA = FindAnglefromX(MuX, MuY, 0, 0)
            stRESSchECK = (Math.Abs(Pu) / Pr) + (Math.Abs(MuX) / MrX) + (Math.Abs(MuY) / MrY)
            Mcapx1 = (1 - (Math.Abs(Pu) / Pr) - (Math.Abs(MuY) / MrY)) * MrX
            Dim Mcapy1 As Double = (1 - (Math.Abs(Pu) / Pr) - (Math.Abs(MuX) / MrX)) * MrY
            ' Pu is negative here, so subtracting the Pu terms adds |Pu| times d/6 and b/6 to the
            ' check, weighted by the angle. For example, with BETA=0, Pu=-10, d=12 and MrrX=100,
            ' the addition is 0.2.
            Mcapx2 = (Math.Abs(MuX) / MrrX) + (Math.Abs(MuY) / MrrY) - (MyI.ConvDX * Pu * (d * Math.Abs(Math.Cos(BETA)) / (6 * MrrX) + b * Math.Abs(Math.Sin(BETA)) / (6 * MrrY)))
            Dim Mcapx3 As Double = MrrX * (1 - (Math.Abs(MuY) / MrrY) - (MyI.ConvDX * Pu * (d * Math.Abs(Math.Cos(BETA)) / (6 * MrrX) + b * Math.Abs(Math.Sin(BETA)) / (6 * MrrY))))
            Dim Mcapy2 As Double = MrrY * (1 - (Math.Abs(MuX) / MrrX) - (MyI.ConvDX * Pu * (d * Math.Abs(Math.Cos(BETA)) / (6 * MrrX) + b * Math.Abs(Math.Sin(BETA)) / (6 * MrrY))))
            ' The larger of the two ratios is returned. The capacities follow whichever one
            ' governs, and both are floored at 0.
            AASHTO_STR_CHECK_TENSION_RECT = Math.Max(stRESSchECK, Mcapx2)
            McapX = Mcapx1
            McapY = Mcapy1
            If Mcapx2 > stRESSchECK Then
                McapX = Mcapx3
                McapY = Mcapy2
            End If
            McapX = Math.Max(McapX, 0)
            McapY = Math.Max(McapY, 0)
        End Function

        ''' <summary>
        ''' When UnitSystem is above 1, d and b are converted with UC.Dx so they can be compared
        ''' with the fixed 12 limit. Southern pine gets 1 when both sides are under 12, otherwise
        ''' 0.9. Other wood gets a grade factor under wide-face loading, or (12/d)^(1/9) when d
        ''' exceeds 12. For example, d=16 gives about 0.968.
        ''' </summary>
        Public Function Cf_SizeEffectFactorFbo(ByRef d As Double, ByRef b As Double, ByVal GradeType As Integer, ByRef WideFaceLoading As Boolean, ByRef Fbo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef WoodType As Integer) As Double
            'NY CODE Section 4.4.5.B.5
            Dim [DIM] As Double, DIMx As Double, Fb As Double
            [DIM] = d
            DIMx = b
            Fb = Fbo
            If MyI.UnitSystem > 1 Then
                Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                [DIM] = [DIM] * UC.Dx
                Fb = Fb * UC.DensityFactor
                DIMx *= UC.Dx
            End If
            Select Case WoodType
                Case WoodType_SouthernPine, WoodType_MixedSouthernPine
                    If [DIM] < 12 And DIMx < 12 Then
                        'NY Code Section 4.4.5.B.4
                        Cf_SizeEffectFactorFbo = 1
                    Else
                        Cf_SizeEffectFactorFbo = 0.9
                    End If
                Case Else
                    Dim Cf As Double = 1.0

                    If WideFaceLoading Then
                        Select Case GradeType
                            Case GradeType_SelectStructural
                                Cf = 0.86
                            Case GradeType_No1
                                Cf = 0.74
                            Case GradeType_No2
                                Cf = 1
                        End Select
                    Else
                        If [DIM] > 12 Then Cf = (12 / [DIM]) ^ (1 / 9)
                    End If
                    Return Cf
            End Select
        End Function
        ''' <summary>
        ''' Southern pine follows the same rule as bending. Other wood uses 1.1 for select
        ''' structural and No1. No2 depends on the larger side: 1.05 up to 8, 1.0 up to 12, and 0.9
        ''' above. Other grade values give 1; WideFaceLoading is ignored.
        ''' </summary>
        Public Function Cf_SizeEffectFactorFco(ByRef d As Double, ByRef b As Double, ByVal GradeType As Integer, ByRef WideFaceLoading As Boolean, ByRef Fbo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef WoodType As Integer) As Double
            'NY CODE Section 4.4.5.B.??
            Dim [DIM] As Double, DIMx As Double, Fb As Double
            [DIM] = d
            DIMx = b
            Fb = Fbo
            If MyI.UnitSystem > 1 Then
                Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                [DIM] = [DIM] * UC.Dx
                Fb = Fb * UC.DensityFactor
                DIMx *= UC.Dx
            End If
            Select Case WoodType
                Case WoodType_SouthernPine, WoodType_MixedSouthernPine
                    If [DIM] < 12 And DIMx < 12 Then
                        'NY Code Section 4.4.5.B.4 ' 0.9
                        Cf_SizeEffectFactorFco = 1
                    Else
                        Cf_SizeEffectFactorFco = 0.9
                    End If
                Case Else
                    Dim Cf As Double = 1.0
                    Select Case GradeType
                        Case GradeType_SelectStructural
                            Cf = 1.1
                        Case GradeType_No1
                            Cf = 1.1
                        Case GradeType_No2
                            Dim MAX_DIM_DIMx As Double = Math.Max([DIM], DIMx)
                            If MAX_DIM_DIMx <= 8 Then
                                Cf = 1.05
                            ElseIf MAX_DIM_DIMx > 8 And MAX_DIM_DIMx <= 12 Then
                                Cf = 1
                            Else
                                Cf = 0.9
                            End If
                    End Select
                    Return Cf
            End Select
        End Function
        ''' <summary>
        ''' Same pattern as the compression factor, but with 1.4 and 1.3 for the two upper grades.
        ''' No2 gets 1.2 up to 8, 1.1 up to 10, 1.0 up to 12, and 0.9 above.
        ''' </summary>
        Public Function Cf_SizeEffectFactorFto(ByRef d As Double, ByRef b As Double, ByVal GradeType As Integer, ByRef WideFaceLoading As Boolean, ByRef Fbo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef WoodType As Integer) As Double
            'NY CODE Section 4.4.5.B.??
            Dim [DIM] As Double, DIMx As Double, Fb As Double
            [DIM] = d
            DIMx = b
            Fb = Fbo
            If MyI.UnitSystem > 1 Then
                Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                [DIM] = [DIM] * UC.Dx
                Fb = Fb * UC.DensityFactor
                DIMx *= UC.Dx
            End If
            Select Case WoodType
                Case WoodType_SouthernPine, WoodType_MixedSouthernPine
                    If [DIM] < 12 And DIMx < 12 Then
                        'NY Code Section 4.4.5.B.4
                        Cf_SizeEffectFactorFto = 1
                    Else
                        Cf_SizeEffectFactorFto = 0.9
                    End If
                Case Else
                    Dim Cf As Double = 1.0

                    Select Case GradeType
                        Case GradeType_SelectStructural
                            Cf = 1.4
                        Case GradeType_No1
                            Cf = 1.3
                        Case GradeType_No2
                            Dim MAX_DIM_DIMx As Double = Math.Max([DIM], DIMx)
                            If MAX_DIM_DIMx <= 8 Then
                                Cf = 1.2
                            ElseIf MAX_DIM_DIMx > 8 And MAX_DIM_DIMx <= 10 Then
                                Cf = 1.1
                            ElseIf MAX_DIM_DIMx > 10 And MAX_DIM_DIMx <= 12 Then
                                Cf = 1
                            Else
                                Cf = 0.9
                            End If
                    End Select
                    Return Cf
            End Select
        End Function
        ''' <summary>
        ''' Uses the product Fbo*Cf, unit-converted when needed. At or below 1.15 the factor is 1.
        ''' Above that, depth up to 4 gives 0.85 and larger depths give 1.
        ''' </summary>
        Public Function AASHTO_Cm_WetServiceFactorFbo(ByRef d As Double, ByRef Fbo As Double, ByRef Cf As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'B.11.3.2 Adjustment by Stress Class and Moisture Content
            'Cf is supposed to be calculated with Fbo
            Dim [DIM] As Double, Fb As Double
            [DIM] = d
            Fb = Fbo * Cf
            If MyI.UnitSystem > 1 Then
                Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                [DIM] = [DIM] * UC.Dx
                Fb = Fb * UC.DensityFactor
            End If
            If Fb <= 1.15 Then
                AASHTO_Cm_WetServiceFactorFbo = 1
            Else
                If [DIM] <= 4 Then
                    AASHTO_Cm_WetServiceFactorFbo = 0.85
                Else
                    AASHTO_Cm_WetServiceFactorFbo = 1.0
                End If
            End If
        End Function
        ''' <summary>
        ''' At or below 0.75, depth up to 4 gives 1 and larger depths give 0.91. Above 0.75, depth
        ''' up to 4 gives 0.8 and larger depths give 0.91.
        ''' </summary>
        Public Function AASHTO_Cm_WetServiceFactorFco(ByRef d As Double, ByRef Fco As Double, ByRef Cf As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'B.11.3.2 Adjustment by Stress Class and Moisture Content
            'Cf is supposed to be calculated with Fco
            Dim [DIM] As Double, Fb As Double
            [DIM] = d
            Fb = Fco * Cf
            If MyI.UnitSystem > 1 Then
                Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                [DIM] = [DIM] * UC.Dx
                Fb = Fb * UC.DensityFactor
            End If
            If Fb <= 0.75 Then
                If [DIM] <= 4 Then
                    AASHTO_Cm_WetServiceFactorFco = 1
                Else
                    AASHTO_Cm_WetServiceFactorFco = 0.91
                End If
            Else
                If [DIM] <= 4 Then
                    AASHTO_Cm_WetServiceFactorFco = 0.8

                Else
                    AASHTO_Cm_WetServiceFactorFco = 0.91
                End If
            End If
        End Function
        ''' <summary>
        ''' Fixed divisor that Analyze and ReturnFb use to form Fbo.
        ''' </summary>
        Function Ckf_Flexure() As Double
            'LRFD Art. 4.4.1.2.b
            Return 2.9411764705882355
        End Function
        Function Ckf_Comp() As Double
            'LRFD Art. 4.4.1.2
            Return 2.7777777777777777
        End Function
        ''' <summary>
        ''' Returns an index into T1, or -1 when no candidate has a stress ratio in (0, 1].
        ''' </summary>
        Public Function Optimize(ByRef T1 As List(Of TimberSection), ByRef SEC As TimberSection, ByRef MyL As BeamLoad, ByRef BC As SteelBeamXml.BeamCheckData,
            ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef TC As TimberDesignCode, ByRef FS_LL As Double, ByRef MyDescribe As String, ByVal OptAsk As Boolean, ByVal IsCompMember As Boolean, ByVal IsTempMember As Boolean, ByRef Timber() As MaterialRoutines.Material) As Integer
            Dim lINT As Integer = T1.Count - 1
            Dim BCC(lINT) As SteelBeamXml.BeamCheckData
            Dim I As Integer
            Dim WeightFirst As Double
            ' The weight of the current section is the reference for scaling Offset and Spacing.
            ' For example, a candidate weighing 60 against 40 multiplies them by 1.5.
            WeightFirst = SEC.GetWeight(Timber, MyI)
            For I = 0 To lINT
                Dim MyL1 As BeamLoad = MyL
                MyL1.Offset *= T1(I).GetWeight(Timber, MyI) / WeightFirst
                MyL1.Spacing *= T1(I).GetWeight(Timber, MyI) / WeightFirst
                ' Each candidate is analysed with the material selected by its own TimbMatIndex.
                AnalyzePost(T1(I), MyL1, BCC(I), MyI, Timber(T1(I).TimbMatIndex), TC, IsCompMember, IsTempMember)
            Next I
            ' LRFD presets scale every ratio by FS_LL. For example, 0.7 with FS_LL=1.4 becomes
            ' 0.98 and still passes.
            If Not TC.IsService Then
                For I = 0 To lINT
                    BCC(I).StressCheck *= FS_LL
                Next I
            End If
            Dim J As Integer = -1
            Dim K As Integer = -1
            Dim ARRPOS() As Integer, ARRAREA() As Double, NAV() As String, AvgA As Double
            For I = 0 To lINT
                ' A ratio of exactly zero is excluded, as is any ratio above 1.
                If BCC(I).StressCheck <= 1 And BCC(I).StressCheck > 0 Then
                    K = K + 1
                    ' The three parallel arrays grow by one entry for each passing candidate.
                    ReDim Preserve ARRPOS(K), ARRAREA(K), NAV(K)
                    If K = 0 Then AvgA = T1(I).Area
                    ARRPOS(K) = I
                    ARRAREA(K) = T1(I).Area
                    NAV(K) = T1(I).Name & ", Stress check= " & CStr(Math.Round(BCC(I).StressCheck, 3))
                    Try
                        ' J tracks the passing section with the smallest area; on equal areas, the
                        ' later one wins.
                        If T1(I).Area <= AvgA Then
                            AvgA = T1(I).Area
                            J = I
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next I
            Dim NSTR As String()
            If J >= 0 Then
                Dim NavList As Integer = 10
                ' The parallel arrays are sorted and the display strings NSTR are built only when
                ' at least one section passed.
                SortListRedesignList(ARRAREA, ARRPOS, NAV, NavList, MyI, NSTR, False)
            End If
            Dim POS_DES_IF_NOSORT As Integer = 0
            If OptAsk Then
                If J >= 0 Then
                    ' The user's choice MyVAL indexes the sorted ARRPOS, which maps it back to a
                    ' position in T1.
                    Dim FRM_SLABSEL As New FRM_OptimizeSlabsSelect(ARRPOS, ARRAREA, NSTR, POS_DES_IF_NOSORT, MyDescribe)
                    J = ARRPOS(FRM_SLABSEL.MyVAL)
                Else
                    MsgBox("Optimization failed to find a proper steel section.", MsgBoxStyle.OkOnly, "Optimization: Routine failed to find proper reinforcement")
                End If
            End If
            ' Without the prompt, J remains the smallest-area passing section, or -1 with no
            ' message.
            Return J
        End Function
    End Class
End Module
