Imports HelixPile.MODcomputations
Imports HelixPile.ModMain
Imports CBIOS4NET


Partial Module MOD_WavePressures

    Public EnableQuayModule As Boolean = True
   

    Partial Public Class WaveAnalysisSettings
        Public DesignMethod As Integer

        ''' <summary>
        ''' These numbers are stored in DesignMethod and saved to the project file. Renumbering one
        ''' changes the meaning of files already saved.
        ''' </summary>
        Public Const DesignMethod_Ignored As Integer = 0
        Public Const DesignMethod_SainFlou As Integer = 1
        Public Const DesignMethod_Leidraad_Kustwerken_2003 As Integer = 2
        Public Const DesignMethod_CEM_2002 As Integer = 3
        Public Const DesignMethod_SainFlou_Simplified As Integer = 4
        Public Const DesignMethod_Miche As Integer = 5
        Public Const DesignMethod_Goda As Integer = 6
        Public Const DesignMethod_ModifiedGoda As Integer = 7
        Public Const DesignMethod_Allsop As Integer = 8
        Public Const DesignMethod_PROVERBS As Integer = 9
        Public Const DesignMethod_Cuomo_2010 As Integer = 10
        Public Const DesignMethod_ASCE_7_16 As Integer = 11
        Public Const DesignMethod_ASCE_7_22 As Integer = 12
        Public Const DesignMethod_Blackmore As Integer = 13
        Public Const DesignMethod_Camfield As Integer = 14
        ' the USACE EM 1110-4-141 pressures, numbered after the methods above
        Public Const DesignMethod_USACE_EM_11104141 As Integer = 15

        ' SEAWARD DESIGN METHODS FOR HOW TO HANDLE THE DEFAULT STRUCTURE 
        Public DesignMethod_Seaward As Integer = DesignMethod_SainFlou '  for now the Way to compute the structue is by Sainflou 
        ''' <summary>
        ''' DesignMethod_Seaward starts as DesignMethod_SainFlou, which is 1. That is the same value
        ''' as DesignMethod_Seaward_SainFlouMcConnell, so a new instance labels itself "SainFlou
        ''' (McConnell)". The value 0 means Default.
        ''' </summary>
        Public Const DesignMethod_Seaward_Default As Integer = 0
        Public Const DesignMethod_Seaward_SainFlouMcConnell As Integer = 1


        ' LINE ANGLE COMPARAED TO SHORE LINE  = 0 = Perpendicular WAVES 
        Public AngleWaveDEG As Double = 0

        Public LowWaveBaseAssumeUplift As Boolean
        Public LowWaveBaseUplift_UseLandwardValue As Boolean ' rather then adding foreshore to the support
        Public BETA As Double ' Top DX used for wave analysis 
        Public Hdesign As Double
        ''' <summary>
        ''' The default of 1 selects Hdesign_Leidraad.
        ''' </summary>
        Public Hdesign_Option As Integer = 1

        Public Const Hdesign_User As Integer = 0 ' USER ASSIGNED 
        Public Const Hdesign_Leidraad As Integer = 1
        Public Const Hdesign_Goda As Integer = 2
        Public Const Hdesign_Hs As Integer = 3
        Public Const Hdesign_ASCE722 As Integer = 4


        Public Hs As Double = 3   ' Significant wave height ( average of the highest 1/3 of the waves that come onto the shore.
        ' highest one-third of all of the waves 
        ' Usually a Wave Spectrum input)

        ' Hsi is used if a wave train analysis was origionally used. and there is a more concentrated
        ' wave that can be computed with depth of the wave.
        ' Normally a TIME SERIES ( RANDOM WAVES) computation
        Public Hsi As Double = 3
        Public H As Double = 3
        Public ho As Double = 1  ' ho= Surf similarity parameter ,
        ' zero if wave is not broken


        ' ******** STATISTICAL WEIGHTED WAVE HEIGHTS THAT ARE ANALYZED 
        Public H1_3 As Double
        Public H1_10 As Double
        Public Hmo As Double = 0.7 '0.7 assumed wave height from the top of structure to use because the wall diminishes
        ' this greatly during extreme conditions.

        '*******************************************************************************
        Public k As Integer = 1000
        Public Duration As Double = 6
        Public Tp As Double = 9

        ' Average WAVE across a post storm condition peak period (representive of any wave coming in to a beach)                 is the average time between successive wave crests arriving at a beach and is the result of converting the wave spectrum to a time history using a program 
        ' (i.e., WAVAN).  This is the average wave period from analysis of the waves impacted the shore
        ' of interest.
        ' T1_3 is the average of the highest 1/3 of the waves
        ' T1_10 is the average of the highest 1/10 of the waves 
        ' TP is the the maximum height from the average of the highest 1/(n=number of waves) is peaked

        Public T1_3 As Double = 8
        Public Tavg As Double = 7
        Public Tloc As Double = 6
        Public L As Double = 100


        ''' <summary>
        ''' The default of 0 selects WaveLengthMethod_User.
        ''' </summary>
        Public WaveLengthMethod As Integer = 0
        Public Const WaveLengthMethod_User As Integer = 0
        Public Const WaveLengthMethod_Tpeak As Integer = 1
        Public Const WaveLengthMethod_T1_3 As Integer = 2
        Public Const WaveLengthMethod_Tavg As Integer = 3
        Public Const WaveLengthMethod_Tloc As Integer = 4

        Public Side As Integer = Side_Auto

        Public Const Side_Auto As Integer = 0 ' Give the program the ability to pick up the visible elements and automatically determined /assigned the wave side and seaward side
        Public Const Side_Left As Integer = 1 ' Consider waves come from the left
        Public Const Side_Right As Integer = 2 ' Consider waves come from the right
        Public Const Side_Both As Integer = 3 ' when both sides have IDENTICAL criteria such as FREEBOARD or LAYERS.

        Public WaveType As Integer = 0 '   Lower or Higher


        ''' <summary>
        ''' By default the left side takes the higher wave and the right side the lower wave.
        ''' </summary>
        Public WaveTypeLeft As Integer = WaveType_Higher  ' affected higher ( behind crest) or lower (in front of crest)
        Public WaveTypeRight As Integer = WaveType_Lower

        ''' <summary>
        ''' These 0 and 1 values are saved as-is in WaveType, WaveTypeLeft and WaveTypeRight, so
        ''' their numbers must not change.
        ''' </summary>
        Public Const WaveType_Lower As Integer = 0 ' crest is DOWN at location (uplift is worst on the pile because of landward trough is highest at location)
        Public Const WaveType_Higher As Integer = 1 ' crest is UP at location  (compression is worst on the pile because of structure covers the maximum crest height)

        Public Goda_l1 As Double = 1
        Public Goda_l2 As Double = 1
        Public Goda_l3 As Double = 1


        Public BrokenTopOption As Integer ' method to account for percentages to deduct from Top
        Public Const BrokenTopIgnored As Integer = 0
        Public Const BrokenTop_Takahashi_Hosoyamada As Integer = 1

        Public RubbleMoundReductions As Integer = 0 ' USE TO MULTIPLY THE RUBBLE MOUND PRESSURES A PERCENTAGE LESS
        Public Const RubbleMount_Ignored As Integer = 0
        Public Const RubbleMount_Takasashi_1990 As Integer = 1


        ' SOME WAVE THEORIES GIVES AN ORBITAL WAVE LENGTH SOMETHING THAT
        ' ABSORBS A MUCH LARGER SURFACE MASS FROM WHICH WE THEN EQUATE 
        ' AS A BREAKING WAVE LENGTH. 
        ' IT DIMENTIONALY MAKES MORE SENSE TO USE THIS ADJUSTMENT
        ' BUT WE HAVE NO EXPERIMENT TO GIVE A BETTER ANSWER
        ' OTHER THEN WAVES DONT SEEM TO BREAK LIKE WE INTERPRET THEM 
        Public UseLowWaveAdjustment As Boolean = False
        Public lowWaveAdjust As Double = 0.5

        Public Cr As Double = 1 ' Wave Runup Slope reduction coefficient from literature

        '*****************************************
        ' Running up of The Wave  ( upward on the wall)
        ' Conversion from Significant wave height to design height


        Public EuroTopEquation As Integer = 0
        ''' <summary>
        ''' EuroTopEquation starts at 0, which is OverTop_Ignore, so no overtopping method is
        ''' selected unless one is set.
        ''' </summary>
        Public Const OverTop_Ignore As Integer = 0 ' no overtopping is computed 
        Public Const OverTopEQ_EurOtop As Integer = 1 ' use new Equations from EURTOP website 
        Public Const OverTopEq_6_49 As Integer = 2
        Public Const OverTopEq_6_50 As Integer = 3
        Public Const OverTopEq_6_51 As Integer = 4
        Public Const OverTopEq_6_52 As Integer = 5
        Public Const OverTopEq_6_53 As Integer = 6
        Public Const OverTopEq_6_54 As Integer = 7

        ' Is the foreshore over the pile length able to dissipate energy.
        Public InfluenceOfForeshore As Integer ' How to apply the foreshore ( 0 Auto, 1 Include, 2 Ignore). 
        ''' <summary>
        ''' InfluenceOfForeshore has no initializer, so it starts at 0, which is ForeShore_Auto.
        ''' </summary>
        Public Const ForeShore_Auto As Integer = 0
        Public Const ForeShore_Include As Integer = 1
        Public Const ForeShore_Ignore As Integer = 2

        ' ASCE7 ROOF IMPACT PRESSURE ACCOUNTING FOR BREAKING WAVES REQUIRES AN EQUIPMENT COEFICIENT VALUE ( 1-4)
        Public Cp As Double = 2.8

        ' ASCE 7 Risk Category definition.
        Public ASCE7_RISK_CATEGORY As Integer '0= CAT I, 1 = CAT II, 2 = CAT III, 3= CAT IV 

        ''' <summary>
        ''' These are only constants. No field in this class stores one of them.
        ''' </summary>
        Public Const ASCE_WAVE_METHOD_1_BreakingWaves As Integer = 0 ' COMPUTE Lateral load in structure using plane normal from orientation
        Public Const ASCE_WAVE_METHOD_2_FLOODHAZARARDSTUDY As Integer = 1
        Public Const ASCE_WAVE_METHOD_3_NUMERICALMODEL As Integer = 2
        Public Const ASCE_WAVE_METHOD_4_PHYSICALMODEL As Integer = 3

        Public isASCEbreakingWave As Boolean = False

        ' The ASCE7 equation understands that for the wave action up lift and downdraft are below the 1000A^3/2 criteria and 
        ' are not given a load plan
        ' Horizontal is instead given a BLUNT sides because of two curling waves in the sea.

        Public FootingIncludeUplift As Boolean = True ' FOOTING UPLIFT 


        ''' <summary>
        ''' Only values 0 to 14 have a label here. Any other value returns an empty string.
        ''' </summary>
        Public Function ReturnDesignMethod() As String
            Select Case DesignMethod
                Case DesignMethod_Ignored

                    Return "Ignored"
                Case DesignMethod_SainFlou
                    Return "Sainflou"
                Case DesignMethod_Leidraad_Kustwerken_2003
                    Return "Leidraad (2003)"
                Case DesignMethod_CEM_2002
                    Return "CEM 2002"
                Case DesignMethod_SainFlou_Simplified
                    Return "Sainflou alt Eq."
                Case DesignMethod_Miche
                    Return "Miche"
                Case DesignMethod_Goda
                    Return "Goda"
                Case DesignMethod_ModifiedGoda
                    Return "Modified Goda (1994)"
                Case DesignMethod_Allsop
                    Return "Allsop (impact waves)"
                Case DesignMethod_PROVERBS
                    Return "PROVERBS (auto select)"
                Case DesignMethod_Cuomo_2010
                    Return "Cuomo 2010 (impact waves)"
                Case DesignMethod_ASCE_7_16
                    Return "ASCE 7-16, " & ReturnASCE7CAT()
                Case DesignMethod_ASCE_7_22
                    Return "ASCE 7-22, " & ReturnASCE7CAT()
                Case DesignMethod_Blackmore
                    Return "Blackmore"
                Case DesignMethod_Camfield
                    Return "Camfield"
                Case Else
                    Return ""
            End Select


        End Function

        Public Function ReturnDesignMethod_Seaward() As String
            Select Case DesignMethod_Seaward
                Case DesignMethod_Seaward_Default
                    Return "Default"

                Case DesignMethod_Seaward_SainFlouMcConnell
                    Return "SainFlou (McConnell)"
            End Select
            Return ""

        End Function
        Public Function ReturnHDesign() As String

            ' The number shown is what Return_Hinc gives for two Nothing arguments, rounded to 3
            ' decimals, so 6.66667 shows as 6.667. It is not read from the Hdesign field here.
            Dim h_INC As Double = Return_Hinc(Nothing, Nothing)
            Dim scrip As String
            ' If Hdesign_Option is outside 0 to 4, scrip stays Nothing. Nothing joins as an empty
            ' string, so only the number is returned.
            Select Case Hdesign_Option
                Case Hdesign_User
                    scrip = "User ="
                Case Hdesign_Leidraad
                    scrip = "Leidraad 2.2 Hs= "
                Case Hdesign_Goda
                    scrip = "Goda 1.8 H1_3= "
                Case Hdesign_Hs
                    scrip = "Use Hs= "
                Case Hdesign_ASCE722
                    scrip = "ASCE7-22 1.5 Hs"

            End Select
            Return scrip & Math.Round(h_INC, 3)

        End Function

        Public Function ReturnASCE7CAT() As String
            Select Case ASCE7_RISK_CATEGORY
                Case 0
                    Return "Cat. I"
                Case 1
                    Return "Cat. II"
                Case 2
                    Return "Cat. III"
                Case 3
                    Return "Cat. IV"
                Case 4
                    Return ", Cp= " & Math.Round(Cp, 3)
                Case Else
                    Return ""
            End Select


        End Function
        ''' <summary>
        ''' Pass a WaveType value here, such as WaveTypeLeft or WaveTypeRight, not a Side constant.
        ''' Side_Left is 1, so it would read as "Higher wave". Values other than 0 and 1 return an
        ''' empty string. MySide is ByRef but is never changed.
        ''' </summary>
        Public Function ReturnWaveSideDescription(ByRef MySide As Integer) As String
            Select Case MySide

                Case WaveType_Lower 'reduce use


                    Return "Lower wave (reduce u)" ' crest is down
                Case WaveType_Higher

                    Return "Higher wave" '(reduce d)

            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Only heights, ho and the wavelength L are scaled by U.L. Periods, Duration, k,
        ''' AngleWaveDEG, BETA and the coefficients keep their values. Each call multiplies again,
        ''' so call it once per unit change. For example, with U.L = 2, Hs 3 becomes 6 and L 100
        ''' becomes 200.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Hdesign *= U.L
            H *= U.L
            ho *= U.L

            H1_10 *= U.L
            H1_3 *= U.L
            Hs *= U.L
            Hsi *= U.L
            Hmo *= U.L
            L *= U.L
            ' Rounding to U.rL decimals happens after scaling. For example, with U.rL = 1, a
            ' scaled Hs of 9.84252 is stored as 9.8, and that lost precision stays in the field.
            If DoRound Then
                Hdesign = Math.Round(Hdesign, U.h)
                H = Math.Round(H, U.h)
                ho = Math.Round(ho, U.h)
                H1_10 = Math.Round(H1_10, U.h)
                H1_3 = Math.Round(H1_3, U.h)
                Hs = Math.Round(Hs, U.h)
                Hsi = Math.Round(Hsi, U.h)
                Hmo = Math.Round(Hmo, U.h)
                L = Math.Round(L, U.h)

            End If


        End Sub
        ''' <summary>
        ''' Every field is a value type, so the copy shares nothing with the original. AngleWaveDEG
        ''' is copied along with the other fields.
        ''' </summary>
        Public Function Clone() As WaveAnalysisSettings
            Return New WaveAnalysisSettings() With {
                .DesignMethod = DesignMethod,
                .DesignMethod_Seaward = DesignMethod_Seaward,
                .AngleWaveDEG = AngleWaveDEG,
                .LowWaveBaseAssumeUplift = LowWaveBaseAssumeUplift,
                .LowWaveBaseUplift_UseLandwardValue = LowWaveBaseUplift_UseLandwardValue,
                .BETA = BETA,
                .Hdesign = Hdesign,
                .Hdesign_Option = Hdesign_Option,
                .Hs = Hs,
                .H = H,
                .ho = ho,
                .H1_3 = H1_3,
                .H1_10 = H1_10,
                .Hsi = Hsi,
                .k = k,
                .Duration = Duration,
                .Hmo = Hmo,
                .Tp = Tp,
                .T1_3 = T1_3,
                .Tavg = Tavg,
                .Tloc = Tloc,
                .L = L,
                .WaveLengthMethod = WaveLengthMethod,
                .Side = Side,
                .WaveType = WaveType,
                .WaveTypeLeft = WaveTypeLeft,
                .WaveTypeRight = WaveTypeRight,
                .Goda_l1 = Goda_l1,
                .Goda_l2 = Goda_l2,
                .Goda_l3 = Goda_l3,
                .BrokenTopOption = BrokenTopOption,
                .RubbleMoundReductions = RubbleMoundReductions,
                .UseLowWaveAdjustment = UseLowWaveAdjustment,
                .lowWaveAdjust = lowWaveAdjust,
                .Cr = Cr,
                .EuroTopEquation = EuroTopEquation,
                .InfluenceOfForeshore = InfluenceOfForeshore,
                .Cp = Cp,
                .ASCE7_RISK_CATEGORY = ASCE7_RISK_CATEGORY,
                .isASCEbreakingWave = isASCEbreakingWave,
                .FootingIncludeUplift = FootingIncludeUplift
                }


        End Function
        ''' <summary>
        ''' AngleWaveDEG is not written here, so it is not stored in the project file.
        ''' </summary>
        Public Sub WriteToXml(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("WaveAnalysisSettings")
            w.WriteAttributeString("ID", ID)
            ' Each value goes through VB's implicit conversion to String, which follows the
            ' current culture, so a Double such as 0.7 can be written as "0,7" on some systems.
            ' Whatever reads the file must parse with the same culture. Booleans are written as
            ' "True" or "False".
            w.WriteElementString("DesignMethod", DesignMethod)
            w.WriteElementString("DesignMethod_Seaward", DesignMethod_Seaward)

            w.WriteElementString("LowWaveBaseAssumeUplift", LowWaveBaseAssumeUplift)
            w.WriteElementString("LowWaveBaseUplift_UseLandwardValue", LowWaveBaseUplift_UseLandwardValue)
            w.WriteElementString("BETA", BETA)
            w.WriteElementString("Hdesign", Hdesign)
            w.WriteElementString("Hdesign_Option", Hdesign_Option)

            w.WriteElementString("Hs", Hs)
            w.WriteElementString("Hsi", Hsi)
            w.WriteElementString("H", H)
            w.WriteElementString("ho", ho)
            w.WriteElementString("H1_3", H1_3)
            w.WriteElementString("H1_10", H1_10)
            w.WriteElementString("Hmo", Hmo)
            w.WriteElementString("k", k)
            w.WriteElementString("Duration", Duration)


            w.WriteElementString("Tp", Tp)
            w.WriteElementString("T1_3", T1_3)
            w.WriteElementString("Tavg", Tavg)
            w.WriteElementString("Tloc", Tloc)
            w.WriteElementString("L", L)
            w.WriteElementString("WaveLengthMethod", WaveLengthMethod)
            w.WriteElementString("Side", Side)
            w.WriteElementString("WaveType", WaveType)
            w.WriteElementString("WaveTypeLeft", WaveTypeLeft)
            w.WriteElementString("WaveTypeRight", WaveTypeRight)
            w.WriteElementString("Goda_l1", Goda_l1)
            w.WriteElementString("Goda_l2", Goda_l2)
            w.WriteElementString("Goda_l3", Goda_l3)
            w.WriteElementString("BrokenTopOption", BrokenTopOption)
            w.WriteElementString("RubbleMoundReductions", RubbleMoundReductions)
            w.WriteElementString("UseLowWaveAdjustment", UseLowWaveAdjustment)
            w.WriteElementString("lowWaveAdjust", lowWaveAdjust)
            w.WriteElementString("Cr", Cr)
            w.WriteElementString("EuroTopEquation", EuroTopEquation)
            ' Is the foreshore over the pile length able to dissipate energy.

            w.WriteElementString("InfluenceOfForeShore", InfluenceOfForeshore)
            w.WriteElementString("Cp", Cp)
            w.WriteElementString("ASCE7_RISK_CATEGORY", ASCE7_RISK_CATEGORY)

            w.WriteElementString("isASCEbreakingWave", isASCEbreakingWave)
            w.WriteElementString("FootingIncludeUplift", FootingIncludeUplift)

            w.WriteEndElement()

        End Sub


    End Class

End Module
