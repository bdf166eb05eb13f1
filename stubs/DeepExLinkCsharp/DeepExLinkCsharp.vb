' Stand-in for the program family's companion library DeepExLinkCsharp (not the real library: no
' folder here holds it). Written from HelixPile's callers (MOD_Helical.16.vb) with only the members
' they name: the code lists of deep-foundation load tests. Each value is the one HelixPile's own
' constants give the same code (Helical_Pile: DeepFoundationTypeCode_*, DisplacementLocationCode_*,
' DriveSequenceCode_*, DriveSequence2Code_*, PileTipTreatment_*), so the two read alike.

Namespace Global.DeepExLinkCsharp

    Public Enum DeepFoundationTypeConstant
        Unknown = 0
        Auger_Cast_in_Place = 1
        Bored_Cast_in_Place = 2
        CastinPlace_Cased = 3
        Steel_Pipe_Pile = 4
        FullDisplacement_Cast_in_Place = 5
        Helical = 6
        Micropile = 7
        MicroPile_IBO = 8
        Open_Cast_in_Place = 9
        Rammed_Cast_in_Place = 10
        StemConcrete = 11
        Driven_Cast_in_Place_Shell = 12
        Steel_H_Pile = 13
        Driven_Cast_in_Place_Closed = 14
        Driven_Cast_in_Place_Open = 15
        Steel_Tube_Pile = 16
        Timber = 17
    End Enum

    Public Enum DisplacementLocationConstant
        TopOfPile = 0
        BottomOfPile = 1
        LoadTransferSegment = 2
    End Enum

    Public Enum DriveSequenceConstant
        Unknown = 0
        InitialDrive = 1
        Restrike_1 = 2
        Restrike_2 = 3
        Restrike_3 = 4
        Restrike_4 = 5
        Restrike_5 = 6
        Restrike_6 = 7
        Restrike_7 = 8
    End Enum

    Public Enum DriveSequence2Constant
        TreatNullAsUnknown = 0
        BegOfDrive = 1
        BegOfDrive2 = 2
        BegOfRestr1 = 3
        BegOfRestr2 = 4
        BegOfRestr3 = 5
        BegOfRestr4 = 6
        BegOfRestr5 = 7
        BegOfRestr6 = 8
        EndOfDrive = 9
        EndOfRestr1 = 10
        EndOfRestr2 = 11
        EndOfRestr3 = 12
        EndOfRestr4 = 13
    End Enum

    Public Enum PileTipTreatmentConstant
        T_UNK = 0
        SH_DS = 1
        SH_HPP = 2
        SH_HPT = 3
        SH_NONE = 4
        SH_OTHER = 5
        SPC_CP = 6
        SPC_CTDT = 7
        SPC_CTTP = 8
        SPC_CTTR = 9
        SPC_NONE = 10
        SPC_OTHER = 11
        SPC_RC = 12
        SPO_CSI = 13
        SPO_CSO = 14
        SPO_CSU = 15
        SPO_NONE = 16
        SPO_OTHER = 17
        SPO_TWB = 18
        T_NONE = 19
        T_OTHER = 20
        T_PB = 21
        T_PP = 22
    End Enum

End Namespace
