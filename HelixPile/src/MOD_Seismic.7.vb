#Region "GEOTEHNICAL and STRUCTURAL ANALYSIS and DESIGN"
'ooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooo
'                                                                        o
'     MM      MM  OOOOOOOO  DDDDDDD    SSSSSSS   OOOOOOOO  EEEEEEEE     o
'     M M    M M  O      O  D      D  S          O      O  E           o
'     M  M  M  M  O  OO  O  D      D  S          O  OO  O  EEEEEEEE     o
'     M   MM   M  O      O  D      D   SSSSSSS   O      O  E           o
'     M        M  OOOOOOOO  DDDDDDD           S  OOOOOOOO  EEEEEEEE     o
'                                                                        o
'ooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooo
'
'************************************************************************************

Partial Module MOD_Seismic

End Module
#End Region 'GEOTEHNICAL and STRUCTURAL ANALYSIS and DESIGN
