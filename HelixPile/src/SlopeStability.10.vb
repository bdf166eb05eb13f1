Partial Friend Module SlopeStability


    ''' <summary>
    ''' Builds the parametric record for a timber strut. It derives an axial stiffness per unit run
    ''' S, writes the working steps into TextToWrite, and returns a one-line record. Extremo1,
    ''' Extremo2, Grupo, Peso and the elevation pass through unchanged.
    ''' </summary>
    Public Function PAR_GEN_ELPL_FromTimberStrut(ByVal Extremo1 As String, ByVal Extremo2 As String, ByRef Strut As SoilReinforcement.Support, _
                                         ByRef Aseccion As TimberSectionLibrary.TimberSection, ByRef Grupo As String, ByVal IndiceCombinacion As Integer, _
                                         ByRef Peso As Double, TipoCalcu As Integer, ByRef DatosEsquema As ProjectInfoHelper.ProjectInfo2, ByRef TextToWrite As String, ByRef TextToWriteParam As String, ByRef IsElementFoundation As Boolean) As String

        Dim rtn As String = ""

        Dim Alfa2 As Double = 0.0305 '  m²/Mn/m²

        ' The capacity per unit run, with its sign flipped and rounded to 5 places. For example,
        ' Pult 100 at Spacing 2 gives -50. A zero Spacing makes this value, and S below, infinite
        ' or NaN.
        Dim Pult As Double = Math.Round(-Strut.Pult(IndiceCombinacion) / Strut.Spacing, 5)
        Dim PultPresf As Double = 0.0008
        Dim PreLoad As Double = Math.Round(Strut.Prestress(IndiceCombinacion) / Strut.Spacing, 4)
        Dim PreLoad1 As Double = Strut.Prestress(IndiceCombinacion)

        ' Struts that are not prestressed in this combination get the small fixed value 0.0008 for
        ' both the per-run prestress and the raw prestress, instead of their stored prestress.
        If Strut.IsPrestressed(IndiceCombinacion) = False Then
            PreLoad = 0.0008
            PreLoad1 = 0.0008
        End If

        If TipoCalcu = 2 Then
            Alfa2 = 0.0236
        End If

        ' Any TipoCalcu of 2 or more ends with Alfa2 taken from the scheme span as 0.009 /
        ' Span^1.1. Only values below 2 keep 0.0305.
        If TipoCalcu >= 2 Then
            Alfa2 = 0.009 / DatosEsquema.Span ^ 1.1
        End If

        ' The stiffness factor is the stored percentage divided by 88. With adjustment switched
        ' off it is fixed at 0.009.
        Dim AFact As Double = Strut.StiffAdjustPercent / 88.0
        If Strut.AdjustStiffness = False Then AFact = 0.009

        ' S = AFact·Area/Alfa2, then ×0.009/Spacing, then ×0.009/Lfree, rounded to 10 places.
        ' Example: AFact 1, Area 0.01 and Alfa2 0.0305 give 0.32787. Spacing 2 gives 0.0014754,
        ' and Lfree 3 gives about 0.0000044262.
        Dim S = AFact * Aseccion.Area / Alfa2
        'm2/mn/m2 *  m²     /(  mn    /m2  )
        S = S * 0.009 / Strut.Spacing
        ' mn

        S = S * 0.009 / Strut.Lfree
        'mn

        S = Math.Round(S, 10)


        ' This is an assignment, not an append, so any text the caller had in TextToWrite is
        ' replaced. Every following line starts with TextToWriteParam.
        TextToWrite = TextToWriteParam & ".EXC(0)=PAR.EXC(0)+" & Strut.Elevation & "" & Extremo2 & ""

        TextToWrite &= TextToWriteParam & ""
        ' Echoes the inputs of the stiffness derivation (AFact, rounded area, Alfa2, spacing, free
        ' length) and the resulting S, with the scheme's unit labels between them.
        TextToWrite &= TextToWriteParam & "" & AFact & "" & Math.Round(Aseccion.Area, 4) & DatosEsquema.Texture & "" & Alfa2 & DatosEsquema.Texture & "" & DatosEsquema.Panel & "" & Strut.Spacing & " " & DatosEsquema.Panel & "" & Strut.Lfree & " " & DatosEsquema.Panel & "" & S & ""

        TextToWrite &= TextToWriteParam & "" & Math.Round(Strut.Pult(IndiceCombinacion), 3) & "" & Strut.Spacing & "" & Math.Round(Pult, 3) & " " & DatosEsquema.Material & "" & DatosEsquema.Panel & ""
        TextToWrite &= TextToWriteParam & "" & Math.Round(PreLoad1, 3) & " " & DatosEsquema.Material & "" & Math.Round(Strut.Spacing, 3) & " " & DatosEsquema.Panel & "" & PreLoad & " " & DatosEsquema.Material & "" & DatosEsquema.Panel & ""


        If Strut.AllowTension = True Then
            TextToWrite &= TextToWriteParam & ""
            PultPresf = -Pult

        End If

        TextToWrite &= TextToWriteParam & ""

        If Strut.AllowTension = True Then
            PultPresf = 999999

        End If

        ' From here on the returned record carries the fixed 9999999 in the Pult field. The
        ' per-run capacity computed above appears only in TextToWrite.
        Pult = 9999999

        Dim Alias1 As String = ""
        ' Slave struts get an alias token appended directly after the last numeric field, with no
        ' separating space.
        If Strut.IsSlave Then
            Alias1 = "{S1_Puntal}A.0="
        End If


        ' Foundation elements use PAR=0 and place Peso before the two capacity fields. The other
        ' case uses PAR=26 and places Peso last, so whatever reads the record must follow this
        ' field order.
        If IsElementFoundation Then
            rtn = TextToWriteParam & ".PAR(0)={STANDARD PAR=0 " & Extremo1 & " " & Extremo2 & " " & Strut.Elevation & " " & Grupo & " " & S & " " & PreLoad & " " & Peso & " " & Pult & " " & PultPresf & Alias1 & " P_0}"
        Else
            rtn = TextToWriteParam & ".PAR(0)={STANDARD PAR=26 " & Extremo1 & " " & Extremo2 & " " & Strut.Elevation & " " & Grupo & " " & S & " " & PreLoad & " " & Pult & " " & PultPresf & " " & Peso & Alias1 & " P_0}"
        End If

        Return rtn
    End Function
    ''' <summary>
    ''' Same stiffness and prestress derivation as the timber strut, but for a concrete section. It
    ''' always returns the PAR=26 layout and has no foundation branch.
    ''' </summary>
    Public Function PAR_GEN_ELPL_FromSLAB(ByVal Extremo1 As String, ByVal Extremo2 As String, ByRef Strut As SoilReinforcement.Support, _
                                         ByRef Aseccion As SectionModule.ConcreteSection, ByRef Grupo As String, ByVal IndiceCombinacion As Integer, _
                                         ByRef Peso As Double, TipoCalcu As Integer, ByRef DatosEsquema As ProjectInfoHelper.ProjectInfo2, ByRef TextToWrite As String, ByRef TextToWriteParam As String) As String


        Dim Alfa2 As Double = 0.0305 '  m²/Mn/m²

        Dim Pult As Double = Math.Round(-Strut.Pult(IndiceCombinacion) / Strut.Spacing, 5)
        Dim PultPresf As Double = 0.0008
        Dim PreLoad As Double = Math.Round(Strut.Prestress(IndiceCombinacion) / Strut.Spacing, 4)
        Dim PreLoad1 As Double = Strut.Prestress(IndiceCombinacion)

        If Strut.IsPrestressed(IndiceCombinacion) = False Then
            PreLoad = 0.0008
            PreLoad1 = 0.0008
        End If

        If TipoCalcu = 2 Then
            Alfa2 = 0.0236
        End If

        If TipoCalcu >= 2 Then
            Alfa2 = 0.009 / DatosEsquema.Span ^ 1.1
        End If

        Dim AFact As Double = Strut.StiffAdjustPercent / 88.0
        If Strut.AdjustStiffness = False Then AFact = 0.009

        ' Any factor at or below 0.0008, such as one from a zero or negative percentage, is
        ' replaced by 0.009 so that S cannot collapse to zero or turn negative.
        If AFact <= 0.0008 Then AFact = 0.009

        Dim S = AFact * Aseccion.Area / Alfa2
        'm2/mn/m2 *  m²     /(  mn    /m2  )
        S = S * 0.009 / Strut.Spacing
        ' mn

        S = S * 0.009 / Strut.Lfree
        'mn

        S = Math.Round(S, 10)


        TextToWrite = TextToWriteParam & ".EXC(0)=PAR.EXC(0)+" & Strut.Elevation & "" & Extremo2 & ""

        TextToWrite &= TextToWriteParam & ""
        TextToWrite &= TextToWriteParam & "" & AFact & "" & Math.Round(Aseccion.Area, 4) & DatosEsquema.Texture & "" & Alfa2 & DatosEsquema.Texture & "" & DatosEsquema.Panel & "" & Strut.Spacing & " " & DatosEsquema.Panel & "" & Strut.Lfree & " " & DatosEsquema.Panel & "" & S & ""

        TextToWrite &= TextToWriteParam & "" & Math.Round(Strut.Pult(IndiceCombinacion), 3) & "" & Strut.Spacing & "" & Math.Round(PultPresf, 3) & " " & DatosEsquema.Material & "" & DatosEsquema.Panel & ""
        TextToWrite &= TextToWriteParam & "" & Math.Round(PreLoad1, 3) & " " & DatosEsquema.Material & "" & Math.Round(Strut.Spacing, 3) & " " & DatosEsquema.Panel & "" & PreLoad & " " & DatosEsquema.Material & "" & DatosEsquema.Panel & ""

        Dim Alias1 As String = ""
        If Strut.IsSlave Then
            ' Slave slabs use their own alias token, again appended with no space before it.
            Alias1 = "{S1_LosaInferior}A.0="
        End If


        ' The field order matches the non-foundation strut record: ends, elevation, group, S,
        ' prestress, Pult, PultPresf, Peso, then the alias.
        Return TextToWriteParam & ".PAR(0)={STANDARD PAR=26 " & Extremo1 & " " & Extremo2 & " " & Strut.Elevation & " " & Grupo & " " & S & " " & PreLoad & " " & Pult & " " & PultPresf & " " & Peso & Alias1 & " P_0}"

    End Function


End Module
