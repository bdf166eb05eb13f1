Partial Module CodeTables

    Partial Public Class PileModel

#Region "Construction Method"

        ' Construction method codes: the numbers are those of ConstructionMethodShortCode and
        ' ConstructionMethodShortDescription (0 DIHA ... 6 BTR); the later ones follow in the order the callers list them.
        Public Const CONSTRUCTION_METHOD_DriveInPlace As Integer = 0
        ''' <summary>
        ''' Both names hold 0, so returning either one gives the same code.
        ''' </summary>
        Public Const CONSTRUCTION_METHOD_DRIVE_IN_PLACE As Integer = CONSTRUCTION_METHOD_DriveInPlace
        Public Const CONSTRUCTION_METHOD_TopWorkingToePositioned As Integer = 1
        Public Const CONSTRUCTION_METHOD_CastInPlace As Integer = 2
        Public Const CONSTRUCTION_METHOD_TOP_WORKING_TOE_NOT_POSITIONED As Integer = 3
        Public Const CONSTRUCTION_METHOD_TOP_WORKING_TOE_DRIVEN As Integer = 4
        Public Const CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED As Integer = 5
        Public Const CONSTRUCTION_METHOD_BottomWorkingToePositioned As Integer = CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED
        Public Const CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_NOT_POSITIONED As Integer = 6
        Public Const CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_DRIVEN As Integer = 7
        ''' <summary>
        ''' Codes 7 to 14 have no entry in ConstructionMethodShortCode or
        ''' ConstructionMethodShortDescription, which return "N/A" for them.
        ''' </summary>
        Public Const CONSTRUCTION_METHOD_Shell_and_Core As Integer = 8
        Public Const CONSTRUCTION_METHOD_post_installed_concrete_filled As Integer = 9
        Public Const CONSTRUCTION_METHOD_post_installed_grouted As Integer = 10
        Public Const CONSTRUCTION_METHOD_POST_INSTALLED_WITH_PILE_CAP As Integer = 11
        Public Const CONSTRUCTION_METHOD_post_installed_without_pile_cap As Integer = 12
        Public Const CONSTRUCTION_METHOD_post_installed_without_pile_cap_grouted As Integer = 13
        Public Const CONSTRUCTION_METHOD_MicroPile_DRILLED As Integer = 14
        ' Geometry codes as in DeepFoundationGeometryCode (0 Abstract, 1 Circular, 2 Rectangular).
        Public Const DEEP_FOUNDATION_GEOMETRY_ABSTRACT As Integer = 0
        Public Const DEEP_FOUNDATION_GEOMETRY_CIRCULAR As Integer = 1
        Public Const DEEP_FOUNDATION_GEOMETRY_RECTANGULAR As Integer = 2
        ' General deep foundation type: 0 is the driven/positioned family of GetFHWAconstructionMethodCodeFromGeneralTYpe.
        Public Const DEEP_FOUNDATION_TYPE_MICROPILE As Integer = 1


        ''' <summary>
        ''' Maps a long construction code to a constant after trimming and upper-casing, so " twtp "
        ''' gives 1. Nothing and an empty string both return 0, the same value as "DIHA". A caller
        ''' therefore cannot tell a missing code from DIHA. Any unlisted code returns -1.
        ''' </summary>
        Public Shared Function GetConstructionMethodConstant(a As String) As Integer

            If a Is Nothing Then
                Return CONSTRUCTION_METHOD_DriveInPlace
            End If

            Select Case a.Trim.ToUpper
                Case "" ' N/A
                    Return CONSTRUCTION_METHOD_DriveInPlace

                ' Several codes share a constant. CFCS, CFDB, CFA and CFAD give 2. DIHA, DHAB,
                ' DIWB and DIWT give 0. CFS and CS give 8. Mapping the constant back with
                ' ConstructionMethodShortCode cannot recover which long code was used.
                Case "TWTP" ' TOP WORKING TOE POSITIONED (TYPES: DP, SSP, MSP)
                    Return CONSTRUCTION_METHOD_TopWorkingToePositioned

                Case "CFCS" ' CASED
                    Return CONSTRUCTION_METHOD_CastInPlace

                Case "TWTR" ' TOP WORKING TOE NOT POSITIONED
                    Return CONSTRUCTION_METHOD_TOP_WORKING_TOE_NOT_POSITIONED

                Case "TWTD" ' TOP WORKING TOE DRIVEN
                    Return CONSTRUCTION_METHOD_TOP_WORKING_TOE_DRIVEN

                Case "DIHA" ' DRIVEN IN PLACE, HAMMER AT TOP (DISP, DSP, DPP)
                    Return CONSTRUCTION_METHOD_DriveInPlace

                Case "BTP" 'Bottom Working Toe Positioned (DP, SSP, MSP)
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED

                Case "BTR" ' BOTTOM WORKING, TOE NOT POSITIONED
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_NOT_POSITIONED

                Case "BTD" 'BOTTOM WORKING, TOE DRIVEN
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_DRIVEN
                Case "CFDB" 'Cast-In-Place (All)
                    Return CONSTRUCTION_METHOD_CastInPlace

                Case "DHAB" 'Driven in Place, hammer at bottom (DSB, DPB, DIMB)
                    Return CONSTRUCTION_METHOD_DriveInPlace

                Case "CFS" ' CAST-IN-PLACE SHELL
                    Return CONSTRUCTION_METHOD_Shell_and_Core

                Case "CFA" 'Cast in Place Auger Bored (AP, CAIS, CFA, HDCIP, MSD)
                    Return CONSTRUCTION_METHOD_CastInPlace

                Case "CS" 'Closed-End Steel Pipe (CEPS, DHPS, DPPS, DTS, DTSP, ECSP, PAD, PSC, SI, SSP)
                    Return CONSTRUCTION_METHOD_Shell_and_Core

                Case "DIWB" 'Driven in Water, no casing, bottom hammer (DSB, DPB, DIMB)
                    Return CONSTRUCTION_METHOD_DriveInPlace

                Case "DIWT" 'Driven in Water, no casing, top hammer (DISP, DSP, DPP)
                    Return CONSTRUCTION_METHOD_DriveInPlace

                Case "CFLDTB" 'Open-End Pipe with Bottom Inside Casing Lowered Bottom Hammer (OEPCL)
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_NOT_POSITIONED

                Case "CFLDTT" 'Open-End Pipe with Bottom Inside Casing Lowered Top Hammer (OEPCL)
                    Return CONSTRUCTION_METHOD_TopWorkingToePositioned

                Case "CFWD" 'Cast-In-Place with Casing Withdrawn (CASC/T)
                    Return CONSTRUCTION_METHOD_TOP_WORKING_TOE_DRIVEN

                Case "CFAD" 'Auger Ore-Drilled Cast-In-Place (ACIPP)
                    Return CONSTRUCTION_METHOD_CastInPlace

                Case "OEPULT" 'Open-End Pipe with Bottom Inside Casing Pulled Top Hammer (OEPCP)
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED

                Case "OEPULB" 'Open-End Pipe with Bottom Inside Casing Pulled Top Hammer (OEPCP)
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED

                ' These cases compare against PileModel string constants after Trim and ToUpper.
                ' They match only if those constants are upper-case with no outer spaces. An
                ' earlier literal case with the same text would be chosen first.
                Case CodeTables.PileModel.POST_INSTALLED_CONCRETE_FILLED
                    Return CONSTRUCTION_METHOD_post_installed_concrete_filled

                Case CodeTables.PileModel.POST_INSTALLED_GROUTED
                    Return CONSTRUCTION_METHOD_post_installed_grouted

                Case CodeTables.PileModel.POST_INSTALLED_WITH_PILE_CAP
                    Return CONSTRUCTION_METHOD_POST_INSTALLED_WITH_PILE_CAP

                Case CodeTables.PileModel.POST_INSTALLED_WITHOUT_PILE_CAP
                    Return CONSTRUCTION_METHOD_post_installed_without_pile_cap

                Case CodeTables.PileModel.POST_INSTALLED_WITHOUT_PILE_CAP_GROUTED
                    Return CONSTRUCTION_METHOD_post_installed_without_pile_cap_grouted

                Case Else
                    Return -1

            End Select

        End Function
        ''' <summary>
        ''' Neither ByRef argument is assigned. For type 0, constants 5 and 1 both map to 5, and 0
        ''' maps to 0. Any other pair leaves the Select without a Return, so the function yields the
        ''' Integer default 0, the same value as drive-in-place. For example, (0, 2) gives 0 and (3,
        ''' 1) gives 0.
        ''' </summary>
        Public Shared Function GetFHWAconstructionMethodCodeFromGeneralTYpe(ByRef DeepFoundationGeneralTypeCodeConstant As Integer, ByRef ConstructionMethodConstant As Integer) As Integer

            Select Case DeepFoundationGeneralTypeCodeConstant
                Case 0

                    Select Case ConstructionMethodConstant

                        Case CONSTRUCTION_METHOD_BottomWorkingToePositioned
                            Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED

                        Case CONSTRUCTION_METHOD_TopWorkingToePositioned
                            Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED

                        Case CONSTRUCTION_METHOD_DriveInPlace
                            Return CONSTRUCTION_METHOD_DRIVE_IN_PLACE

                    End Select

                ' The micropile type returns 14 whatever the construction method argument is.
                Case DEEP_FOUNDATION_TYPE_MICROPILE
                    Return CONSTRUCTION_METHOD_MicroPile_DRILLED
            End Select

        End Function
        ''' <summary>
        ''' Only 0 to 6 have short codes. These round-trip through
        ''' GetConstructionMethodShortConstant: for example, 1 gives "CSTP", which maps back to 1.
        ''' Negative values and 7 and above give "N/A", which maps back to -1.
        ''' </summary>
        Public Shared Function ConstructionMethodShortCode(ByVal a As Integer) As String
            Select Case a
                Case 0
                    Return "DIHA"
                Case 1
                    Return "CSTP"
                Case 2
                    Return "CFCS"
                Case 3
                    Return "TWTR"
                Case 4
                    Return "TWTD"
                Case 5
                    Return "BTP"
                Case 6
                    Return "BTR"
                Case Else
                    Return "N/A"
            End Select
        End Function
        ''' <summary>
        ''' Covers the same 0 to 6 range as ConstructionMethodShortCode, so a code and its
        ''' description stay paired by number.
        ''' </summary>
        Public Shared Function ConstructionMethodShortDescription(ByVal a As Integer) As String
            Select Case a
                Case 0
                    Return "Drive-in-Place"
                Case 1
                    Return "Top Working, Toe Positioned (SSP)"
                Case 2
                    Return "Cast-In-Place (All)"
                Case 3
                    Return "Top Working, Toe Not Positioned (OEPCL)"
                Case 4
                    Return "Top Working, Toe Driven (CASC/T)"
                Case 5
                    Return "Bottom Working, Toe Positioned (DP, SSP, MSP)"
                Case 6
                    Return "Bottom Working, Toe Unpositioned (OEP5n)"
                Case Else
                    Return "N/A"
            End Select
        End Function
        ''' <summary>
        ''' Unlike GetConstructionMethodConstant, this has no Nothing check, so a Nothing argument
        ''' throws on Trim. An empty string returns -1 here, not 0. It also accepts "BTD" for 7,
        ''' which ConstructionMethodShortCode never produces.
        ''' </summary>
        Public Shared Function GetConstructionMethodShortConstant(ByVal a As String) As Integer
            Select Case a.Trim.ToUpper
                Case "CSTP"
                    Return CONSTRUCTION_METHOD_TopWorkingToePositioned
                Case "CFCS"
                    Return CONSTRUCTION_METHOD_CastInPlace
                Case "TWTR"
                    Return CONSTRUCTION_METHOD_TOP_WORKING_TOE_NOT_POSITIONED
                Case "TWTD"
                    Return CONSTRUCTION_METHOD_TOP_WORKING_TOE_DRIVEN
                Case "DIHA"
                    Return CONSTRUCTION_METHOD_DriveInPlace
                Case "BTP"
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_POSITIONED
                Case "BTR"
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_NOT_POSITIONED
                Case "BTD"
                    Return CONSTRUCTION_METHOD_BOTTOM_WORKING_TOE_DRIVEN
                Case Else
                    Return -1
            End Select

        End Function

#End Region

#Region "Deep Foundation Type"
        ''' <summary>
        ''' Any value other than 0, 1 or 2 gives "Customized". That includes the -1 that
        ''' GetDeepFoundationGeometryConstant returns for unknown input.
        ''' </summary>
        Public Shared Function DeepFoundationGeometryCode(ByVal a As Integer) As String
            Select Case a
                Case 0
                    Return "Abstract"
                Case 1
                    Return "Circular"
                Case 2
                    Return "Rectangular"
                Case Else
                    Return "Customized"

            End Select
        End Function
        ''' <summary>
        ''' Returns the same strings as DeepFoundationGeometryCode for every input.
        ''' </summary>
        Public Shared Function DeepFoundationGeometryDescription(ByVal a As Integer) As String
            Select Case a
                Case 0
                    Return "Abstract"
                Case 1
                    Return "Circular"
                Case 2
                    Return "Rectangular"
                Case Else
                    Return "Customized"
            End Select
        End Function
        ''' <summary>
        ''' Accepts only the abbreviations C, R and ABS, trimmed and case-insensitive. The words
        ''' returned by DeepFoundationGeometryCode, such as "Circular", map to -1. A Nothing
        ''' argument throws on Trim.
        ''' </summary>
        Public Shared Function GetDeepFoundationGeometryConstant(ByVal a As String) As Integer
            Select Case a.Trim.ToUpper
                Case "C"
                    Return DEEP_FOUNDATION_GEOMETRY_CIRCULAR
                Case "R"
                    Return DEEP_FOUNDATION_GEOMETRY_RECTANGULAR
                Case "ABS"
                    Return DEEP_FOUNDATION_GEOMETRY_ABSTRACT
                Case Else
                    Return -1
            End Select
        End Function
        Public Shared Function DeepFoundationTypeCodeShort(ByVal a As Integer) As String
            Select Case a
                Case 0
                    Return "PAS"
                Case 1
                    Return "PAW"
                Case 2
                    Return "PAB"
                Case 3
                    Return "DS"
                Case 4
                    Return "DB"
                Case 5
                    Return "DC"
                Case 6
                    ' Code 6 returns the same PileModel constant that
                    ' DeepFoundationTypeDescription returns for 6, so its short code and its
                    ' description are the same string.
                    Return PileModel.CONTINUOUS_FLITGHT_AUGER_PILE
                Case 7
                    Return "STP"
                Case 8
                    Return "W"
                Case 9
                    Return "TP"
                Case 10
                    Return "HP"
                Case 11
                    Return "SSP"
                Case 12
                    Return "PCP"
                Case 13
                    Return "PCIP"
                Case 14
                    Return "PCCP"
                Case 15
                    Return "PC"
                Case 16
                    Return "BSP"
                Case 17
                    Return "RSP"
                Case Else
                    Return "N/A"
            End Select
        End Function
        ''' <summary>
        ''' Uses the same 0 to 17 numbering as DeepFoundationTypeCodeShort, with each description
        ''' taken from a PileModel constant. Any other value gives "N/A".
        ''' </summary>
        Public Shared Function DeepFoundationTypeDescription(ByVal a As Integer) As String
            Select Case a
                Case 0
                    Return PileModel.COMPOSITE_PIPE_A60
                Case 1
                    Return PileModel.COMPOSITE_PIPE_A76
                Case 2
                    Return PileModel.COMPOSITE_PIPE_A9X
                Case 3
                    Return PileModel.SHAFT_DRILLED
                Case 4
                    Return PileModel.BELL_AND_UNDER_REAMED_SHAFT
                Case 5
                    Return PileModel.CROWN_AND_UNDERREAMED_SHAFT
                Case 6
                    Return PileModel.CONTINUOUS_FLITGHT_AUGER_PILE
                Case 7
                    Return PileModel.STELL_PIPE_PILE
                Case 8
                    Return PileModel.WOOD_PILE
                Case 9
                    Return PileModel.TIMBER_PILE
                Case 10
                    Return PileModel.H_PILE
                Case 11
                    Return PileModel.STEEL_SHEET_PILE
                Case 12
                    Return PileModel.PRECAST_PILE
                Case 13
                    Return PileModel.PIECED_CAST_IN_PLACE
                Case 14
                    Return PileModel.PRESTRESSED_CONCRETE_CYLINDER_PILE
                Case 15
                    Return PileModel.PRESTRESSED_CONCRETE_PRECAST
                Case 16
                    Return PileModel.BOX_SECTION_PILES
                Case 17
                    Return PileModel.RAIL_SECTION_PILES
                Case Else
                    Return "N/A"
            End Select
        End Function
#End Region

    End Class

End Module
