Partial Friend Module EarthPressure

    ''' <summary>
    ''' Objeto que contiene propiedades USCS
    ''' </summary>
    Partial Public Class StatusCodes

#Region "Constantes del objeto"
        ''' <summary>
        ''' GW
        ''' </summary>
        Public Const CodeOne As Integer = 1
        ''' <summary>
        ''' GP
        ''' </summary>
        Public Const CodeTwo As Integer = 2
        ''' <summary>
        ''' GM
        ''' </summary>
        Public Const CodeThree As Integer = 3
        ''' <summary>
        ''' GC
        ''' </summary>
        Public Const CodeFour As Integer = 4
        ''' <summary>
        ''' SW (Arena limosa bien graduada)
        ''' </summary>
        Public Const Group5 As Integer = 5
        ''' <summary>
        ''' SP
        ''' </summary>
        Public Const CodeSix As Integer = 6
        ''' <summary>
        ''' SM
        ''' </summary>
        Public Const CodeSeven As Integer = 7
        ''' <summary>
        ''' SC (Arena arcillosa)
        ''' </summary>
        Public Const Group8 As Integer = 8
        ''' <summary>
        ''' CL (Arcilla inorgánica de baja plasticidad)
        ''' </summary>
        Public Const Group9 As Integer = 9
        ''' <summary>
        ''' CH (Arcilla inorgánica de alta plasticidad)
        ''' </summary>
        Public Const Group10 As Integer = 10
        ''' <summary>
        ''' OL (Suelo orgánico de baja plasticidad)
        ''' </summary>
        Public Const Group11 As Integer = 11
        ''' <summary>
        ''' OH (Suelo orgánico de baja plasticidad)
        ''' </summary>
        Public Const Group12 As Integer = 12
        ''' <summary>
        ''' ML (Limo inorgánico de baja plasticidad)
        ''' </summary>
        Public Const Group13 As Integer = 13
        ''' <summary>
        ''' MH (Limo inorgánico de baja plasticidad)
        ''' </summary>
        Public Const Group14 As Integer = 14
        ''' <summary>
        ''' PT (Turba)
        ''' </summary>
        Public Const Group15 As Integer = 15
        ''' <summary>
        ''' LIMO(Rocas "blandas" como los esquistos, areniscas blandas y mal cementadas, etc)
        ''' </summary>
        Public Const Group16 As Integer = 16
        ''' <summary>
        ''' GRAVA LIMOSA(Gravas con mezcla de arenas y limo)
        ''' </summary>
        Public Const Group17 As Integer = 17
        ''' <summary>
        ''' GRAVA ARCILLOSA(Gravas con mezcla de arenas y arcillas)
        ''' </summary>
        Public Const Group18 As Integer = 18
        ''' <summary>
        ''' ARENA LIMOSA(Arenas con mezcla de limos)
        ''' </summary>
        Public Const Group19 As Integer = 19
        ''' <summary>
        ''' ARENA ARCILLOSA(Arenas con mezcla de arcillas)
        ''' </summary>
        Public Const Group20 As Integer = 20
        ''' <summary>
        ''' LIMO ARENOSO(Limos arenosos)
        ''' </summary>
        Public Const Group21 As Integer = 21
        ''' <summary>
        ''' LIMO ARCILLOSO(Limos con mezcla de arcillas)
        ''' </summary>
        Public Const Group22 As Integer = 22
        ''' <summary>
        ''' ARCILLA LIMOSA(Arcillas con mezcla de limo)
        ''' </summary>
        Public Const Group23 As Integer = 23
        ''' <summary>
        ''' ARCILLA ARENOSA(Arcillas arenosas)
        ''' </summary>
        Public Const Group24 As Integer = 24
        ''' <summary>
        ''' ROCA
        ''' </summary>
        Public Const Group25 As Integer = 25
        ''' <summary>
        ''' ROCA DURA(Cuarcita, riolita, granito, basalto, caliza silícea, etc)
        ''' </summary>
        Public Const Group26 As Integer = 26
        ''' <summary>
        ''' ROCA DE DUREZA MEDIA
        ''' </summary>
        Public Const Group27 As Integer = 27
        Public Const Group28 As Integer = 28
        ''' <summary>
        ''' ROCA LLENA DE HUECOS
        ''' </summary>
        Public Const Group29 As Integer = 29
        ''' <summary>
        ''' Material de desecho
        ''' </summary>
        Public Const Group30 As Integer = 30
        ''' <summary>
        ''' Material artificial
        ''' </summary>
        Public Const Group31 As Integer = 31
        ''' <summary>
        ''' Suelos u otros con características especiales
        ''' </summary>
        Public Const Group32 As Integer = 32
        ''' <summary>
        ''' Sin clasificar
        ''' </summary>
        Public Const Unclassified As Integer = 0
#End Region
        Public Shared Function GetUSCSCodeValue(code As String) As Integer

            If String.IsNullOrWhiteSpace(code) Then
                Return StatusCodes.Unclassified
            End If

            Select Case code.Trim().ToUpper()
                Case qc.CodeGW
                    Return StatusCodes.CodeOne
                Case qc.CodeGP
                    Return StatusCodes.CodeTwo
                Case qc.CodeGM
                    Return StatusCodes.CodeThree
                Case qc.CodeGC
                    Return StatusCodes.CodeFour
                Case qc.CodeSW
                    Return StatusCodes.Group5
                Case qc.CodeSP
                    Return StatusCodes.CodeSix
                Case qc.CodeSM
                    Return StatusCodes.CodeSeven
                Case qc.CodeSC
                    Return StatusCodes.Group8
                Case qc.CodeCL
                    Return StatusCodes.Group9
                Case qc.CodeCH
                    Return StatusCodes.Group10
                Case qc.CodeOL
                    Return StatusCodes.Group11
                Case qc.CodeOH
                    Return StatusCodes.Group12
                Case qc.CodeML
                    Return StatusCodes.Group13
                Case qc.CodeMH
                    Return StatusCodes.Group14
                Case qc.CodePT
                    Return StatusCodes.Group15
                Case qc.CodeLIMO
                    Return StatusCodes.Group16
                Case qc.CodeGRAVA_LIMOSA
                    Return StatusCodes.Group17
                Case qc.CodeGRAVA_ARCILLOSA
                    Return StatusCodes.Group18
                Case qc.CodeARENA_LIMOSA
                    Return StatusCodes.Group19
                Case qc.CodeARENA_ARCILLOSA
                    Return StatusCodes.Group20
                Case qc.CodeLIMO_ARENOSO
                    Return StatusCodes.Group21
                Case qc.CodeLIMO_ARCILLOSO
                    Return StatusCodes.Group22
                Case qc.CodeARCILLA_LIMOSA
                    Return StatusCodes.Group23
                Case qc.CodeARCILLA_ARENOSA
                    Return StatusCodes.Group24
                Case qc.CodeROCA
                    Return StatusCodes.Group25
                Case qc.CodeROCA_DURA
                    Return StatusCodes.Group26
                Case qc.CodeROCA_MEDIA
                    Return StatusCodes.Group27
                Case qc.CodeROCA_DURA_METEORIZADA
                    Return StatusCodes.Group28
                Case qc.CodeROCA_CON_HUECOS
                    Return StatusCodes.Group29
                Case qc.CodeMATERIAL_DESECHO
                    Return StatusCodes.Group30
                Case qc.CodeMATERIAL_ARTIFICIAL
                    Return StatusCodes.Group31
                Case qc.CodeSUELOS_U_OTROS_CON_CARACTERISTICAS_ESPECIALES
                    Return StatusCodes.Group32
                Case Else
                    Return StatusCodes.Unclassified
            End Select

        End Function

    End Class


End Module
