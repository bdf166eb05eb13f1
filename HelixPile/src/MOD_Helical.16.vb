' Translates between integer constants and text for several pile classifications: deep foundation
' type, displacement location, drive sequence, drive sequence 2 and pile tip treatment. Each
' scheme has a code function and a description function that map an integer to text, plus a parser
' that maps text back to the integer. Parsers trim their input, and all except the tip treatment
' one also ignore case; unrecognised text gives -1, or 0 for tip treatments.
' PlateDisturbanceFactors holds four parallel arrays of reduction factors indexed by plate
' position. Its lookups clamp the index into range, and it can list the compression set as text.
Imports DeepExLinkCsharp
Partial Module MOD_Helical

    Partial Public Class Helical_Pile

#Region "Pile Classification"



        ''' <summary>
        ''' Parses a foundation type code. Nothing, an empty string and a blank string all give
        ''' DeepFoundationTypeCode_NotDefined, while unrecognised text gives -1. This lets callers
        ''' tell a missing code from a bad one. Because of trimming and upper-casing, " hel " gives
        ''' DeepFoundationTypeCode_HEL.
        ''' </summary>
        Public Shared Function GetDeepFoundationTypeConstant(ByVal foundationTypeCode As String) As Integer

            ' Checked before the Select because calling Trim on Nothing would throw.
            If foundationTypeCode Is Nothing Then Return DeepFoundationTypeCode_NotDefined

            ' Trimming runs before the empty-string case, so whitespace-only input counts as
            ' empty.
            Select Case foundationTypeCode.Trim.ToUpper
                Case "" : Return DeepFoundationTypeCode_NotDefined
                Case "AC" : Return DeepFoundationTypeCode_AC
                Case "BC" : Return DeepFoundationTypeCode_BC
                Case "CC" : Return DeepFoundationTypeCode_CC
                Case "CMP" : Return DeepFoundationTypeCode_CMP
                Case "FC" : Return DeepFoundationTypeCode_FC
                Case "HEL" : Return DeepFoundationTypeCode_HEL
                Case "M" : Return DeepFoundationTypeCode_M
                Case "MI" : Return DeepFoundationTypeCode_MI
                Case "OC" : Return DeepFoundationTypeCode_OC
                Case "RC" : Return DeepFoundationTypeCode_RC
                Case "SC" : Return DeepFoundationTypeCode_SC
                Case "SH" : Return DeepFoundationTypeCode_SH
                Case "SP" : Return DeepFoundationTypeCode_SP
                Case "SPC" : Return DeepFoundationTypeCode_SPC
                Case "SPO" : Return DeepFoundationTypeCode_SPO
                Case "ST" : Return DeepFoundationTypeCode_ST
                Case "T" : Return DeepFoundationTypeCode_T

            End Select

            ' Reached only when no case matched; 'Return -1' inside a Case Else would do the same.
            Return -1

        End Function


#End Region

#Region "Segment Type Classification"

        ''' <summary>
        ''' Returns a defined displacement location code
        ''' </summary>
        Public Shared Function DisplacementLocationCode(ByVal codeValue As Integer) As String
            ' Shares its three constants with DisplacementLocationDescription, so for any input
            ' the code and the description agree. The fallback text "Not Defined" is not accepted
            ' by GetDisplacementLocationConstant, which would give -1 for it.
            Select Case codeValue
                Case DisplacementLocationCode_T : Return "T"
                Case DisplacementLocationCode_B : Return "B"
                Case DisplacementLocationCode_S : Return "S"
                Case Else : Return "Not Defined"
            End Select
        End Function

        ''' <summary>
        ''' Returns a defined displacement location description
        ''' </summary>
        Public Shared Function DisplacementLocationDescription(ByVal codeValue As Integer) As String
            ' Anything other than the three location constants, including -1 from a failed parse,
            ' gives "Not Defined".
            Select Case codeValue
                Case DisplacementLocationCode_T : Return "Top of Pile"
                Case DisplacementLocationCode_B : Return "Bottom of Pile"
                Case DisplacementLocationCode_S : Return "Load Transfer Segment"
                Case Else : Return "Not Defined"
            End Select
        End Function

        ''' <summary>
        ''' Returns the displacement location constant for a location code
        ''' </summary>
        Public Shared Function GetDisplacementLocationConstant(ByVal locationCode As String) As Integer
            ' There is no Nothing check, so callers must pass a non-null string or Trim throws.
            ' Unlike the drive sequence parsers, an empty or blank string gives -1 here, because
            ' no case accepts "".
            Select Case locationCode.Trim.ToUpper
                Case "T" : Return DisplacementLocationCode_T
                Case "B" : Return DisplacementLocationCode_B
                Case "S" : Return DisplacementLocationCode_S
                Case Else : Return -1
            End Select
        End Function

#End Region

#Region "Helical Pile Driving Record Types"

        ''' <summary>
        ''' Returns a defined Drive Sequence code value
        ''' </summary>
        Public Shared Function DriveSequenceCodeShortDescription(ByVal codeValue As Integer) As String
            ' Any integer outside the known constants gives "UNK". GetDriveSequenceConstant maps
            ' "UNK" back to DriveSequenceCode_UNK, so converting text to a number and back never
            ' fails, even for unknown values.
            Select Case codeValue
                Case DriveSequenceCode_UNK : Return "UNK"
                Case DriveSequenceCode_INIT : Return "INIT"
                Case DriveSequenceCode_RD1 : Return "RD1"
                Case DriveSequenceCode_RD2 : Return "RD2"
                Case DriveSequenceCode_RD3 : Return "RD3"
                Case DriveSequenceCode_RD4 : Return "RD4"
                Case DriveSequenceCode_RD5 : Return "RD5"
                Case DriveSequenceCode_RD6 : Return "RD6"
                Case DriveSequenceCode_RD7 : Return "RD7"
                Case Else : Return "UNK"
            End Select
        End Function

        ''' <summary>
        ''' Returns a defined Drive Sequence value
        ''' </summary>
        Public Shared Function DriveSequenceDescription(ByVal codeValue As Integer) As String
            ' Has the same case list as DriveSequenceCodeShortDescription. The fallback "Sequence
            ' Unknown" matches the text for DriveSequenceCode_UNK.
            Select Case codeValue
                Case DriveSequenceCode_UNK : Return "Sequence Unknown"
                Case DriveSequenceCode_INIT : Return "Initial Drive"
                Case DriveSequenceCode_RD1 : Return "Restrike 1"
                Case DriveSequenceCode_RD2 : Return "Restrike 2"
                Case DriveSequenceCode_RD3 : Return "Restrike 3"
                Case DriveSequenceCode_RD4 : Return "Restrike 4"
                Case DriveSequenceCode_RD5 : Return "Restrike 5"
                Case DriveSequenceCode_RD6 : Return "Restrike 6"
                Case DriveSequenceCode_RD7 : Return "Restrike 7"
                Case Else : Return "Sequence Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Returns the Drive Sequence constant for a code value
        ''' </summary>
        Public Shared Function GetDriveSequenceConstant(ByVal sequenceCode As String) As Integer
            ' An empty or blank string and "UNK" both give DriveSequenceCode_UNK. Only other
            ' unrecognised text, such as "RD8", gives -1. A Nothing argument throws on Trim.
            Select Case sequenceCode.Trim.ToUpper
                Case "", "UNK" : Return DriveSequenceCode_UNK
                Case "INIT" : Return DriveSequenceCode_INIT
                Case "RD1" : Return DriveSequenceCode_RD1
                Case "RD2" : Return DriveSequenceCode_RD2
                Case "RD3" : Return DriveSequenceCode_RD3
                Case "RD4" : Return DriveSequenceCode_RD4
                Case "RD5" : Return DriveSequenceCode_RD5
                Case "RD6" : Return DriveSequenceCode_RD6
                Case "RD7" : Return DriveSequenceCode_RD7
                Case Else : Return -1
            End Select
        End Function

#End Region

#Region " Drive Sequence 2 "

        ''' <summary>
        ''' Returns a defined Drive Sequence 2 code value
        ''' </summary>
        Public Shared Function DriveSequence2CodeShortDescription(ByVal codeValue As Integer) As String
            ' Beginning-of-restrike codes run from BOR1 to BOR6, while end-of-restrike codes run
            ' from EOR1 to EOR4. Values outside these cases fall back to "UNK", just as in the
            ' first drive sequence scheme.
            Select Case codeValue

                Case DriveSequence2Code_UNK : Return "UNK"
                Case DriveSequence2Code_BOD : Return "BOD"
                Case DriveSequence2Code_BOD2 : Return "BOD2"
                Case DriveSequence2Code_BOR1 : Return "BOR1"
                Case DriveSequence2Code_BOR2 : Return "BOR2"
                Case DriveSequence2Code_BOR3 : Return "BOR3"
                Case DriveSequence2Code_BOR4 : Return "BOR4"
                Case DriveSequence2Code_BOR5 : Return "BOR5"
                Case DriveSequence2Code_BOR6 : Return "BOR6"

                Case DriveSequence2Code_EOD : Return "EOD"
                Case DriveSequence2Code_EOR1 : Return "EOR1"
                Case DriveSequence2Code_EOR2 : Return "EOR2"
                Case DriveSequence2Code_EOR3 : Return "EOR3"
                Case DriveSequence2Code_EOR4 : Return "EOR4"

                Case Else : Return "UNK"
            End Select
        End Function

        ''' <summary>
        ''' Returns a defined Drive Sequence 2 value
        ''' </summary>
        Public Shared Function DriveSequence2Description(ByVal codeValue As Integer) As String
            ' Has the same case list as DriveSequence2CodeShortDescription. Every constant has a
            ' description, and anything else reads "Unknown".
            Select Case codeValue
                Case DriveSequence2Code_UNK : Return "Unknown"


                Case DriveSequence2Code_BOD : Return "Initial Drive"
                Case DriveSequence2Code_BOD2 : Return "Initial Drive 2"

                Case DriveSequence2Code_BOR1 : Return "Beginning of Restrike 1"
                Case DriveSequence2Code_BOR2 : Return "Beginning of Restrike 2"
                Case DriveSequence2Code_BOR3 : Return "Beginning of Restrike 3"
                Case DriveSequence2Code_BOR4 : Return "Beginning of Restrike 4"
                Case DriveSequence2Code_BOR5 : Return "Beginning of Restrike 5"
                Case DriveSequence2Code_BOR6 : Return "Beginning of Restrike 6"


                Case DriveSequence2Code_EOD : Return "End of Initial Drive"
                Case DriveSequence2Code_EOR1 : Return "End of Restrike 1"
                Case DriveSequence2Code_EOR2 : Return "End of Restrike 2"
                Case DriveSequence2Code_EOR3 : Return "End of Restrike 3"
                Case DriveSequence2Code_EOR4 : Return "End of Restrike 4"

                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Returns the Drive Sequence 2 constant for a code value
        ''' </summary>
        Public Shared Function GetDriveSequence2Constant(ByVal sequence2Code As String) As Integer
            ' Text is trimmed and upper-cased, so "eor2 " gives DriveSequence2Code_EOR2. An empty
            ' string counts as UNK, unrecognised text gives -1, and Nothing throws on Trim.
            Select Case sequence2Code.Trim.ToUpper
                Case "", "UNK" : Return DriveSequence2Code_UNK

                Case "BOD" : Return DriveSequence2Code_BOD
                Case "BOD2" : Return DriveSequence2Code_BOD2

                Case "BOR1" : Return DriveSequence2Code_BOR1
                Case "BOR2" : Return DriveSequence2Code_BOR2
                Case "BOR3" : Return DriveSequence2Code_BOR3
                Case "BOR4" : Return DriveSequence2Code_BOR4
                Case "BOR5" : Return DriveSequence2Code_BOR5
                Case "BOR6" : Return DriveSequence2Code_BOR6

                Case "EOD" : Return DriveSequence2Code_EOD
                Case "EOR1" : Return DriveSequence2Code_EOR1
                Case "EOR2" : Return DriveSequence2Code_EOR2
                Case "EOR3" : Return DriveSequence2Code_EOR3
                Case "EOR4" : Return DriveSequence2Code_EOR4

                Case Else : Return -1
            End Select
        End Function


#End Region

#Region "Pile Tip Treatment"

        ''' <summary>
        ''' Returns the pile tip treatment code
        ''' </summary>
        Public Shared Function GetPileTipTreatmentCode(ByVal tipTreatmentType As Integer) As String
            ' Maps each tip treatment integer to its code constant. Unknown integers fall back to
            ' PileTipTreatmentCode_T_UNK, the same as PileTipTreatment_UNK.
            Select Case tipTreatmentType
                Case PileTipTreatment_UNK : Return PileTipTreatmentCode_T_UNK
                Case PileTipTreatment_SH_DS : Return PileTipTreatmentCode_SH_DS
                Case PileTipTreatment_SH_HPP : Return PileTipTreatmentCode_SH_HPP
                Case PileTipTreatment_SH_HPT : Return PileTipTreatmentCode_SH_HPT
                Case PileTipTreatment_SH_NONE : Return PileTipTreatmentCode_SH_NONE
                Case PileTipTreatment_SH_OTHER : Return PileTipTreatmentCode_SH_OTHER
                Case PileTipTreatment_SPC_CP : Return PileTipTreatmentCode_SPC_CP
                Case PileTipTreatment_SPC_CTDT : Return PileTipTreatmentCode_SPC_CTDT
                Case PileTipTreatment_SPC_CTTP : Return PileTipTreatmentCode_SPC_CTTP
                Case PileTipTreatment_SPC_CTTR : Return PileTipTreatmentCode_SPC_CTTR
                Case PileTipTreatment_SPC_NONE : Return PileTipTreatmentCode_SPC_NONE
                Case PileTipTreatment_SPC_OTHER : Return PileTipTreatmentCode_SPC_OTHER
                Case PileTipTreatment_SPC_RC : Return PileTipTreatmentCode_SPC_RC
                Case PileTipTreatment_SPO_CSI : Return PileTipTreatmentCode_SPO_CSI
                Case PileTipTreatment_SPO_CSO : Return PileTipTreatmentCode_SPO_CSO
                Case PileTipTreatment_SPO_CSU : Return PileTipTreatmentCode_SPO_CSU
                Case PileTipTreatment_SPO_NONE : Return PileTipTreatmentCode_SPO_NONE
                Case PileTipTreatment_SPO_OTHER : Return PileTipTreatmentCode_SPO_OTHER
                Case PileTipTreatment_SPO_TWB : Return PileTipTreatmentCode_SPO_TWB
                Case PileTipTreatment_T_NONE : Return PileTipTreatmentCode_T_NONE
                Case PileTipTreatment_T_OTHER : Return PileTipTreatmentCode_T_OTHER
                Case PileTipTreatment_T_PB : Return PileTipTreatmentCode_T_PB
                Case PileTipTreatment_T_PP : Return PileTipTreatmentCode_T_PP
                Case Else : Return PileTipTreatmentCode_T_UNK
            End Select
        End Function

        ''' <summary>
        ''' Returns the pile tip treatment description
        ''' </summary>
        Public Shared Function GetPileTipTreatmentDescription(ByVal tipTreatmentType As Integer) As String
            ' The NONE and OTHER members of every group return the literal "None" or "Other"
            ' instead of a group constant. Their descriptions therefore do not show which group a
            ' treatment belongs to.
            Select Case tipTreatmentType
                Case PileTipTreatment_UNK : Return "Unknown"
                Case PileTipTreatment_SH_DS : Return PileTipTreatmentDesc_SH_DS
                Case PileTipTreatment_SH_HPP : Return PileTipTreatmentDesc_SH_HPP
                Case PileTipTreatment_SH_HPT : Return PileTipTreatmentDesc_SH_HPT
                Case PileTipTreatment_SH_NONE : Return "None"
                Case PileTipTreatment_SH_OTHER : Return "Other"
                Case PileTipTreatment_SPC_CP : Return PileTipTreatmentDesc_SPC_CP
                Case PileTipTreatment_SPC_CTDT : Return PileTipTreatmentDesc_SPC_CTDT
                Case PileTipTreatment_SPC_CTTP : Return PileTipTreatmentDesc_SPC_CTTP
                Case PileTipTreatment_SPC_CTTR : Return PileTipTreatmentDesc_SPC_CTTR
                Case PileTipTreatment_SPC_NONE : Return "None"
                Case PileTipTreatment_SPC_OTHER : Return "Other"
                Case PileTipTreatment_SPC_RC : Return PileTipTreatmentDesc_SPC_RC
                Case PileTipTreatment_SPO_CSI : Return PileTipTreatmentDesc_SPO_CSI
                Case PileTipTreatment_SPO_CSO : Return PileTipTreatmentDesc_SPO_CSO
                Case PileTipTreatment_SPO_CSU : Return PileTipTreatmentDesc_SPO_CSU
                Case PileTipTreatment_SPO_NONE : Return "None"
                Case PileTipTreatment_SPO_OTHER : Return "Other"
                Case PileTipTreatment_SPO_TWB : Return PileTipTreatmentDesc_SPO_TWB
                Case PileTipTreatment_T_NONE : Return "None"
                Case PileTipTreatment_T_OTHER : Return "Other"
                Case PileTipTreatment_T_PB : Return PileTipTreatmentDesc_T_PB
                Case PileTipTreatment_T_PP : Return PileTipTreatmentDesc_T_PP
                Case Else : Return "Unknown"
            End Select
        End Function


        ''' <summary>
        ''' Retturns the pile tip treatment category
        ''' T_UNK = 0, SH_DS = 1, SH_HPP = 2, SH_HPT = 3, SH_NONE = 4, SH_OTHER = 5, SPC_CP = 6, SPC_CTDT = 7,
        ''' SPC_CTTP = 8, SPC_CTTR = 9, SPC_NONE = 10, SPC_OTHER = 11, SPC_RC = 12, SPO_CSI = 13, SPO_CSO = 14,
        ''' SPO_CSU = 15, SPO_NONE = 16, SPO_OTHER = 17, SPO_TWB = 18, T_NONE = 19, T_OTHER = 20, T_PB = 21, T_PP = 22
        ''' </summary>
        Public Shared Function GetPileTipTreatmentFromCode(ByVal code As String) As Integer

            ' Returns the literal numbers listed in the summary rather than the PileTipTreatment_
            ' constants. Converting an integer to a code with GetPileTipTreatmentCode and back
            ' only returns the starting integer while those constants keep the listed values. A
            ' Nothing argument gives -1, but unrecognised text gives 0, the same as any of the
            ' group UNK codes.
            If code Is Nothing Then Return -1

            ' Only trimmed, not upper-cased, so matching is case-sensitive, unlike the other
            ' parsers here. If two code constants hold the same text, the first matching case
            ' wins.
            Select Case code.Trim

                Case PileTipTreatmentCode_SH_DS : Return 1
                Case PileTipTreatmentCode_SH_HPP : Return 2
                Case PileTipTreatmentCode_SH_HPT : Return 3
                Case PileTipTreatmentCode_SH_NONE : Return 4
                Case PileTipTreatmentCode_SH_OTHER : Return 5
                ' Every group has its own unknown code. SH_UNK, SPC_UNK, SPO_UNK and T_UNK all
                ' collapse to 0, so parsing an unknown code does not preserve its group.
                Case PileTipTreatmentCode_SH_UNK : Return 0

                Case PileTipTreatmentCode_SPC_CP : Return 6
                Case PileTipTreatmentCode_SPC_CTDT : Return 7
                Case PileTipTreatmentCode_SPC_CTTP : Return 8
                Case PileTipTreatmentCode_SPC_CTTR : Return 9
                Case PileTipTreatmentCode_SPC_NONE : Return 10
                Case PileTipTreatmentCode_SPC_OTHER : Return 11
                Case PileTipTreatmentCode_SPC_RC : Return 12
                Case PileTipTreatmentCode_SPC_UNK : Return 0

                Case PileTipTreatmentCode_SPO_CSI : Return 13
                Case PileTipTreatmentCode_SPO_CSO : Return 14
                Case PileTipTreatmentCode_SPO_CSU : Return 15
                Case PileTipTreatmentCode_SPO_NONE : Return 16
                Case PileTipTreatmentCode_SPO_OTHER : Return 17
                Case PileTipTreatmentCode_SPO_TWB : Return 18
                Case PileTipTreatmentCode_SPO_UNK : Return 0

                Case PileTipTreatmentCode_T_NONE : Return 19
                Case PileTipTreatmentCode_T_OTHER : Return 20
                Case PileTipTreatmentCode_T_PB : Return 21
                Case PileTipTreatmentCode_T_PP : Return 22
                Case PileTipTreatmentCode_T_UNK : Return 0

                ' Unrecognised but non-null text is treated as unknown (0) rather than as a
                ' failure (-1).
                Case Else : Return 0

            End Select

        End Function

        ''' <summary>
        ''' Chains the parser into the description lookup. An unrecognised code becomes 0 and a null
        ''' code becomes -1, and both are then looked up by GetPileTipTreatmentDescription like any
        ''' other integer.
        ''' </summary>
        Public Shared Function GetPileTipTreatmentDescriptionFromCode(ByVal code As String) As String
            Return GetPileTipTreatmentDescription(GetPileTipTreatmentFromCode(code))
        End Function


#End Region


    End Class

    Partial Public Class PlateDisturbanceFactors

        ''' <summary>
        ''' Compression factors, one per plate position starting at index 0. All four arrays are
        ''' public, so callers may replace them with arrays of another length; the lookups clamp to
        ''' whatever bound the array has.
        ''' </summary>
        Public m() As Double
        ''' <summary>
        ''' Parallel set of compression factors for the EL case, looked up by
        ''' Return_Installation_Distrurbance_EL.
        ''' </summary>
        Public mEL() As Double
        ''' <summary>
        ''' Tension factors, read by Return_Installation_Distrurbance_Tension.
        ''' </summary>
        Public mTension() As Double
        ''' <summary>
        ''' Tension factors for the EL case, read by Return_Installation_Distrurbance_EL_Tension.
        ''' </summary>
        Public mEL_Tension() As Double


        ''' <summary>
        ''' Fills all four arrays at once, so a new instance can be queried immediately.
        ''' </summary>
        Public Sub New()
            SetDefault()
        End Sub

        ''' <summary>
        ''' Fills each array with four entries, indices 0 to 3. Compression runs 1, 0.8, 0.7, 0.6
        ''' and tension runs 0.8, 0.7, 0.6, 0.5. The EL arrays start equal to their non-EL partners.
        ''' Calling this again discards any values a caller assigned.
        ''' </summary>
        Public Sub SetDefault()
            ReDim m(3)
            m(0) = 1
            m(1) = 0.8
            m(2) = 0.7
            m(3) = 0.6
            ReDim mEL(3)
            mEL(0) = 1
            mEL(1) = 0.8
            mEL(2) = 0.7
            mEL(3) = 0.6

            ReDim mTension(3)
            mTension(0) = 0.8
            mTension(1) = 0.7
            mTension(2) = 0.6
            mTension(3) = 0.5
            ReDim mEL_Tension(3)
            mEL_Tension(0) = 0.8
            mEL_Tension(1) = 0.7
            mEL_Tension(2) = 0.6
            mEL_Tension(3) = 0.5
        End Sub

        ''' <summary>
        ''' Has no As clause, so it returns Object holding a Double. The index is clamped into [0,
        ''' upper bound], so every plate past the last defined one reuses the last factor. With the
        ''' defaults, iPL = 5 uses index 3 and returns 0.6, and iPL = -2 uses index 0 and returns 1.
        ''' If m is Nothing, the result is 1.0. iPL is passed ByRef but never changed.
        ''' </summary>
        Public Function Return_Installation_Distrurbance(ByRef iPL As Integer)
            Dim dDist As Double = 1.0#
            If m Is Nothing = True Then
            Else
                ' Min caps indices above the array and the following Max lifts negative ones.
                ' Together they keep iPL from ever raising an out-of-range error.
                Dim iSoil As Integer = Math.Min(m.GetUpperBound(0), iPL)
                iSoil = Math.Max(iSoil, 0)
                dDist = m(iSoil)  'm is from 0 up
            End If
            Return dDist
        End Function
        ''' <summary>
        ''' Works like Return_Installation_Distrurbance but reads mEL. It returns 1.0 when mEL is
        ''' Nothing, and clamps the index the same way.
        ''' </summary>
        Public Function Return_Installation_Distrurbance_EL(ByRef iPL As Integer)
            Dim dDist As Double = 1.0#
            If mEL Is Nothing = True Then
            Else
                Dim iSoil As Integer = Math.Min(mEL.GetUpperBound(0), iPL)
                iSoil = Math.Max(iSoil, 0)
                dDist = mEL(iSoil)  'm is from 0 up
            End If
            Return dDist
        End Function

        ''' <summary>
        ''' Clamps iPL against mTension's bounds before reading it. With the defaults, iPL = 0
        ''' returns 0.8, and iPL = 10 clamps to 3 and returns 0.5.
        ''' </summary>
        Public Function Return_Installation_Distrurbance_Tension(ByRef iPL As Integer)
            Dim dDist As Double = 1.0#
            If m Is Nothing = True Then
            Else
                Dim iSoil As Integer = Math.Min(mTension.GetUpperBound(0), iPL)
                iSoil = Math.Max(iSoil, 0)
                dDist = mTension(iSoil)  'm is from 0 up
            End If
            Return dDist
        End Function
        ''' <summary>
        ''' Tension counterpart for the EL case. It reads mEL_Tension with the same clamping; with
        ''' the defaults, iPL = 2 returns 0.6.
        ''' </summary>
        Public Function Return_Installation_Distrurbance_EL_Tension(ByRef iPL As Integer)
            Dim dDist As Double = 1.0#
            If mEL Is Nothing = True Then
            Else
                Dim iSoil As Integer = Math.Min(mEL_Tension.GetUpperBound(0), iPL)
                iSoil = Math.Max(iSoil, 0)
                dDist = mEL_Tension(iSoil)  'm is from 0 up
            End If
            Return dDist
        End Function

        ''' <summary>
        ''' Joins the compression factors in m with "/", giving "1/0.8/0.7/0.6" for the defaults. It
        ''' gives "1" when m is Nothing, and the bare first value for a one-element array. Only m is
        ''' listed, never the EL or tension arrays.
        ''' </summary>
        Public Function Return_String_Bearing() As String
            Dim strMarker As String
            If m Is Nothing = True Then
                strMarker = "1"
            Else
                ' CStr formats with the current culture, so the decimal separator in the result
                ' may be a comma on some systems.
                strMarker = CStr(m(0))
                If m.GetUpperBound(0) > 0 Then
                    Dim i As Integer
                    For i = 1 To m.GetUpperBound(0)
                        strMarker = strMarker & "/" & CStr(m(i))
                    Next
                End If
            End If
            Return strMarker
        End Function
    End Class
End Module
