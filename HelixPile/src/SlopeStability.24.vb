Imports DeepEx

Partial Module SlopeStability
    ' Divisors the cohesion and Su change commands write their values with: fk as given, AY over
    ' the project's Offset factor for the later codes. No file sets them: guess 1, values in the
    ' project's units.
    Private fk As Double = 1
    Private AY As Double = 1


    ''' <summary>
    ''' Writes a friction change as numbered assignment lines, only when the flag at index is False.
    ''' Each line starts with the layer number, a period and five spaces, then varname and the
    ''' operator. Example: nAsta 4, TYPE 0 and VAL 30 give "4.     v = 30" and "4.     v += 30" on
    ''' separate lines.
    ''' </summary>
    Public Function PAR_CHANGEcommand_FR(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange,
                                         ByRef index As Integer, ByRef varname As String) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        ' Callers pass the 1-based layer number as index. An index past the end of the array
        ' throws here, and the generator's catch turns the whole result empty.
        If RefMember(index) = False Then
            ' TYPE -1 writes a plain assignment and 1 writes an increment. 0 writes both, with the
            ' same value. Any other TYPE leaves the text empty.
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    ' VAL.ToString follows the current culture. Each line ends with CRLF, so
                    ' several results can be concatenated line by line.
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        ' Returns an empty string when the flag is True or TYPE is not one of the three handled
        ' codes.
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function
    ''' <summary>
    ''' Writes a cohesion change in the same line format as the friction builder, but divides the
    ''' value by a coefficient that depends on SupportID. The generators pass the stage number as
    ''' SupportID.
    ''' </summary>
    Public Function PAR_CHANGEcommand_COHE(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange, ByVal SupportID As Integer,
                                         ByRef index As Integer, ByRef varname As String, ByRef C_elem As ProjectInfoHelper.ProjectInfo2) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        ' fk applies below 3. From 3 on the coefficient is AY over the project Offset. Example: AY
        ' 1 and Offset 0.5 give a coefficient of 2, so VAL 10 is written as 5. An Offset of 0 with
        ' positive AY makes the coefficient infinite and the written value 0.
        Dim coeff As Double = fk
        If SupportID >= 3 Then coeff = AY / C_elem.Offset
        ' Written only where the layer flag is False, the same as for friction, Ka and Kp.
        If RefMember(index) = False Then
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function
    ''' <summary>
    ''' Writes an active earth pressure coefficient change with the raw value, the False flag test
    ''' and the same TYPE codes as the friction builder.
    ''' </summary>
    Public Function PAR_CHANGEcommand_KA(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange,
                                         ByRef index As Integer, ByRef varname As String) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        If RefMember(index) = False Then
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function
    ''' <summary>
    ''' Passive coefficient counterpart of the Ka builder: same flag test, TYPE codes and line
    ''' format, with the value unscaled.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Kp(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange,
                                         ByRef index As Integer, ByRef varname As String) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        If RefMember(index) = False Then
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function


    ''' <summary>
    ''' Writes a stiffness factor change without any flag test. The text therefore depends only on
    ''' TYPE, giving one line for -1 or 1, two for 0 and none otherwise.
    ''' </summary>
    Public Function PAR_CHANGEcommand_STIFAC(ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange,
                                         ByRef varname As String) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        Select Case cmd.TYPE
            'set output a variable
            Case -1
                iFinalStatement += iInt.ToString & ".     " & varname & " = "
                iFinalStatement += cmd.VAL.ToString
                iFinalStatement += vbCrLf
            Case 0
                iFinalStatement += iInt.ToString & ".     " & varname & " = "
                iFinalStatement += cmd.VAL.ToString
                iFinalStatement += vbCrLf
                iFinalStatement += iInt.ToString & ".     " & varname & " += "
                iFinalStatement += cmd.VAL.ToString
                iFinalStatement += vbCrLf
            Case 1
                iFinalStatement += iInt.ToString & ".     " & varname & " += "
                iFinalStatement += cmd.VAL.ToString
                iFinalStatement += vbCrLf
        End Select

        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function

    ''' <summary>
    ''' Writes an undrained strength change. It uses the same SupportID-dependent coefficient as
    ''' cohesion but the opposite flag test.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Su(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange, ByVal SupportID As Integer,
                                         ByRef index As Integer, ByRef varname As String, ByRef C_elem As ProjectInfoHelper.ProjectInfo2) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        Dim coeff As Double = fk
        If SupportID >= 3 Then coeff = AY / C_elem.Offset
        ' Only layers whose flag is True are written, so for a given flag exactly one of the
        ' cohesion and Su builders can produce text.
        If RefMember(index) = True Then
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += (cmd.VAL / coeff).ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function
    ''' <summary>
    ''' Writes an undrained modulus change with the raw value, gated like Su on a True flag at
    ''' index.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Eu(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange,
                                         ByRef index As Integer, ByRef varname As String) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        If RefMember(index) = True Then
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function
    ''' <summary>
    ''' Writes a Kwu change with the raw value. The True flag test and TYPE handling are the same as
    ''' in the Eu builder.
    ''' </summary>
    Public Function PAR_CHANGEcommand_Kwu(ByRef RefMember As Boolean(), ByRef elem As BoringHelpers.Boring, ByVal nAsta As Integer, ByRef cmd As SoilChangeFunctions.SoilChange,
                                         ByRef index As Integer, ByRef varname As String) As String
        Dim iFinalStatement As String = ""
        Dim iInt As Integer = nAsta
        If RefMember(index) = True Then
            Select Case cmd.TYPE
                'set output a variable
                Case -1
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 0
                    iFinalStatement += iInt.ToString & ".     " & varname & " = "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
                Case 1
                    iFinalStatement += iInt.ToString & ".     " & varname & " += "
                    iFinalStatement += cmd.VAL.ToString
                    iFinalStatement += vbCrLf
            End Select
        End If
        If iFinalStatement <> "" Then Return iFinalStatement Else Return ""
    End Function
End Module
