Partial Friend Module EarthPressure

    Partial Public Class StatusCodes
        ''' <summary>
        ''' The code text of a status code: the reverse of GetUSCSCodeValue. Unclassified and unknown
        ''' values give an empty text, which GetUSCSCodeValue reads back as Unclassified.
        ''' </summary>
        Public Shared Function GetUSCSCodeString(value As Integer) As String
            ' Select Case tests the arms in the order written and returns from the first arm whose
            ' constant equals value, so if two StatusCodes constants ever shared a number, only
            ' the earlier arm could be reached.
            Select Case value
                ' The first eight arms return the two-letter codes beginning with G and then S;
                ' GetUSCSCodeValue has to map each of these texts back to the same constant for
                ' the round trip to hold.
                Case StatusCodes.CodeOne
                    Return qc.CodeGW
                Case StatusCodes.CodeTwo
                    Return qc.CodeGP
                Case StatusCodes.CodeThree
                    Return qc.CodeGM
                Case StatusCodes.CodeFour
                    Return qc.CodeGC
                Case StatusCodes.Group5
                    Return qc.CodeSW
                Case StatusCodes.CodeSix
                    Return qc.CodeSP
                Case StatusCodes.CodeSeven
                    Return qc.CodeSM
                Case StatusCodes.Group8
                    Return qc.CodeSC
                Case StatusCodes.Group9
                    Return qc.CodeCL
                Case StatusCodes.Group10
                    Return qc.CodeCH
                Case StatusCodes.Group11
                    Return qc.CodeOL
                Case StatusCodes.Group12
                    Return qc.CodeOH
                Case StatusCodes.Group13
                    Return qc.CodeML
                Case StatusCodes.Group14
                    Return qc.CodeMH
                Case StatusCodes.Group15
                    Return qc.CodePT
                ' From Group16 on, the arms return the longer underscore-joined codes instead of
                ' two-letter symbols, so callers cannot assume a fixed text length.
                Case StatusCodes.Group16
                    Return qc.CodeLIMO
                Case StatusCodes.Group17
                    Return qc.CodeGRAVA_LIMOSA
                Case StatusCodes.Group18
                    Return qc.CodeGRAVA_ARCILLOSA
                Case StatusCodes.Group19
                    Return qc.CodeARENA_LIMOSA
                Case StatusCodes.Group20
                    Return qc.CodeARENA_ARCILLOSA
                Case StatusCodes.Group21
                    Return qc.CodeLIMO_ARENOSO
                Case StatusCodes.Group22
                    Return qc.CodeLIMO_ARCILLOSO
                Case StatusCodes.Group23
                    Return qc.CodeARCILLA_LIMOSA
                Case StatusCodes.Group24
                    Return qc.CodeARCILLA_ARENOSA
                Case StatusCodes.Group25
                    Return qc.CodeROCA
                Case StatusCodes.Group26
                    Return qc.CodeROCA_DURA
                Case StatusCodes.Group27
                    Return qc.CodeROCA_MEDIA
                Case StatusCodes.Group28
                    Return qc.CodeROCA_DURA_METEORIZADA
                Case StatusCodes.Group29
                    Return qc.CodeROCA_CON_HUECOS
                Case StatusCodes.Group30
                    Return qc.CodeMATERIAL_DESECHO
                Case StatusCodes.Group31
                    Return qc.CodeMATERIAL_ARTIFICIAL
                Case StatusCodes.Group32
                    Return qc.CodeSUELOS_U_OTROS_CON_CARACTERISTICAS_ESPECIALES
                ' Any other integer, including negatives and values between or beyond the
                ' constants, lands here and gets empty text instead of an exception, so the text
                ' alone cannot tell an unmapped status apart from Unclassified.
                Case Else
                    Return ""
            End Select
        End Function

    End Class

End Module
