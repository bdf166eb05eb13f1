Partial Module SlopeStability


    ''' <summary>
    ''' Builds a text block of material definitions, one header line and one value line per entry,
    ''' for concrete, steel, metal deck, timber and ACI concrete. It also resizes and fills the
    ''' matching name arrays with 8-character labels. Each loop starts at index 1, so entry 0 of
    ''' every input array is neither written nor named.
    ''' </summary>
    Public Function PAR_AddGeneralMaterials(ByRef ConcMat() As MaterialRoutines.Material, ByRef SteelMat() As MaterialRoutines.Material, ByRef MetalDeckMat() As MaterialRoutines.Material, ByRef GenParams As ProjectInfoHelper.ProjectInfo2, ByRef SoilMatNames() As String, ByRef RockMatNames() As String, ByRef MetalDeckMatNames() As String, ByRef TimberMat() As MaterialRoutines.Material, ByRef TimberMatNames() As String, ByVal BuiltOn As Boolean, ByRef ACIIstConc() As MaterialRoutines.Material, ByRef ACIIstConcNames() As String) As String

        Dim i As Integer
        Dim a As String
        a = ""
        ' Whatever the unit system, the last assignment leaves xj as GenParams.Width times
        ' GenParams.Depth, and that product scales every modulus on the value lines; e.g. Width 2
        ' and Depth 0.5 give xj = 1.
        Dim xj As Double = 86
        If GenParams.UnitSystem = 1 Then
            xj = 305
        End If
        If GenParams.UnitSystem >= 2 Then
            xj = GenParams.Width
        End If
        xj = GenParams.Width * GenParams.Depth
        ' sep is a single double-quote character: each material header line starts with one and
        ' each value line with two.
        Dim sep As String = Chr(34)
        a = a & vbCrLf & "; Names of Materials" & vbCrLf
        a = a & sep & vbCrLf

        ' ReDim Preserve keeps existing entries and sizes the name array to ConcMat's upper bound,
        ' so name i pairs with material i.
        ReDim Preserve SoilMatNames(ConcMat.GetUpperBound(0))
        Dim possibleStrain As String
        For i = 1 To ConcMat.GetUpperBound(0)
            SoilMatNames(i) = "CONCRETE_" & i & "_" & ConcMat(i).Name
            possibleStrain = ""
            SoilMatNames(i) = SoilMatNames(i).Replace(" ", "_")
            ' Labels keep only their first 8 characters, so the material name never reaches them:
            ' the prefix "CONCRETE_" alone is 9 characters, so every concrete label reads
            ' "CONCRETE". The prefix also guarantees Substring has at least 8 characters to take.
            SoilMatNames(i) = SoilMatNames(i).Substring(0, 8)

            ' The header line rounds E to 3 decimals and appends GenParams.Solvent directly after
            ' it, with no separator.
            a = a & sep & "MAT, CONC." & i & "," & ConcMat(i).Name & "," & Math.Round(ConcMat(i).ElasticModulus, 3) & GenParams.Solvent & vbCrLf
            If BuiltOn Then
                ' The Poisson ratio is appended only when BuiltOn is set, and only the concrete
                ' and steel entries carry it.
                possibleStrain = ", " & Math.Round(ConcMat(i).PoissonRatio, 3)
            End If
            ' The value line holds the label, a space, then the unrounded E times xj; e.g. E 30000
            ' with xj 2 gives "CONCRETE 60000".
            a = a & sep & sep & "," & SoilMatNames(i) & " " & (ConcMat(i).ElasticModulus * xj) & possibleStrain & vbCrLf

        Next
        a = a & sep & "; Name of concrete materials added " & vbCrLf & vbCrLf
        ReDim Preserve RockMatNames(SteelMat.GetUpperBound(0))
        For i = 1 To SteelMat.GetUpperBound(0)
            RockMatNames(i) = "SIGMA_" & i & "_" & SteelMat(i).Name
            possibleStrain = ""
            RockMatNames(i) = RockMatNames(i).Replace(" ", "_")
            ' For steel the cut keeps the index: i = 3 gives "SIGMA_3_", while i = 12 gives
            ' "SIGMA_12".
            RockMatNames(i) = RockMatNames(i).Substring(0, 8)

            a = a & sep & "MAT, SIGMA." & i & "," & SteelMat(i).Name & "," & Math.Round(SteelMat(i).ElasticModulus, 3) & GenParams.Solvent & vbCrLf
            If BuiltOn Then
                possibleStrain = ", " & Math.Round(SteelMat(i).PoissonRatio, 3)
            End If
            a = a & sep & sep & "," & RockMatNames(i) & " " & (SteelMat(i).ElasticModulus * xj) & possibleStrain & vbCrLf

        Next

        a = a & "; Name of steel materials added " & vbCrLf & vbCrLf


        ReDim Preserve MetalDeckMatNames(MetalDeckMat.GetUpperBound(0))

        For i = 1 To MetalDeckMat.GetUpperBound(0)
            MetalDeckMatNames(i) = "SIGMA_METALDECK_" & i & "_" & MetalDeckMat(i).Name
            MetalDeckMatNames(i) = MetalDeckMatNames(i).Replace(" ", "_")
            ' Every metal deck label cuts to "SIGMA_ME", whatever the index.
            MetalDeckMatNames(i) = MetalDeckMatNames(i).Substring(0, 8)

            a = a & sep & "MAT, SIGMA. " & i & "," & MetalDeckMat(i).Name & "," & Math.Round(MetalDeckMat(i).ElasticModulus, 3) & GenParams.Solvent & vbCrLf
            a = a & sep & sep & "," & MetalDeckMatNames(i) & " " & (MetalDeckMat(i).ElasticModulus * xj) & vbCrLf

        Next
        a = a & sep & "; Name of Metal deck for DW materials added " & vbCrLf & vbCrLf


        ReDim Preserve TimberMatNames(TimberMat.GetUpperBound(0))

        For i = 1 To TimberMat.GetUpperBound(0)

            ' Timber labels carry no material name, and each one cuts to "TIMBER_M".
            TimberMatNames(i) = "TIMBER_MAT_" & i & "_"
            TimberMatNames(i) = TimberMatNames(i).Replace(" ", "_")
            TimberMatNames(i) = TimberMatNames(i).Substring(0, 8)

            a = a & sep & "MAT, TIMBER. " & i & "," & TimberMat(i).Name & "," & Math.Round(TimberMat(i).ElasticModulus, 3) & GenParams.Solvent & vbCrLf
            a = a & sep & sep & "," & TimberMatNames(i) & " " & (TimberMat(i).ElasticModulus * xj) & vbCrLf

        Next

        a = a & sep & "; Name of Timber Materials added " & vbCrLf & vbCrLf


        ReDim Preserve ACIIstConcNames(ACIIstConc.GetUpperBound(0))

        For i = 1 To ACIIstConc.GetUpperBound(0)

            ' The leading space becomes an underscore in the next step, so every ACI label ends up
            ' as "_ACI_CON".
            ACIIstConcNames(i) = " ACI_CONCRETE_" & i & "_" & ACIIstConc(i).Name
            ACIIstConcNames(i) = ACIIstConcNames(i).Replace(" ", "_")
            ACIIstConcNames(i) = ACIIstConcNames(i).Substring(0, 8)

            a = a & sep & "MAT, ACI CONC. " & i & "," & ACIIstConc(i).Name & "," & Math.Round(ACIIstConc(i).ElasticModulus, 3) & GenParams.Solvent & vbCrLf
            a = a & sep & sep & "," & ACIIstConcNames(i) & " " & (ACIIstConc(i).ElasticModulus * xj) & vbCrLf
        Next

        a = a & "; Name of ACI concrete Ist order materials added " & vbCrLf & vbCrLf

        Return a

    End Function
    ''' <summary>
    ''' Formats one uniform surcharge line: the two-quote prefix, "UNIFORM" joined to
    ''' ObjectTypeName, then the point at index 1 (Z, scaled X) before the point at index 0. Only
    ''' the X values are multiplied by unitsf and rounded to 10 decimals; Z values are written as
    ''' returned. The ByRef parameters are only read.
    ''' </summary>
    Public Function PAR_AddWallSurcharge(ByRef ca As SurchargeCalculations.Surcharge, ByRef sep As String, ByRef i As Integer, ByRef ObjectTypeName As String, ByRef unitsf As Double) As String
        Dim a As String
        a = ""
        a = a & sep & sep & "UNIFORM" & ObjectTypeName & "," & ca.GetZ(1, i) & "," & Math.Round(ca.GetStageX(1, i) * unitsf, 10) & "," & ca.GetZ(0, i) & "," & Math.Round(ca.GetStageX(0, i) * unitsf, 10) & vbCrLf
        Return a
    End Function
    ''' <summary>
    ''' Formats one trapezoid pressure line in the order bottom Y, top Y, bottom X, top X. Only the
    ''' top values are multiplied by DML and rounded to 10 decimals; e.g. boty 2, topy 3, botx 4,
    ''' topx 5 with DML 1.5 give ",2,4.5,4,7.5".
    ''' </summary>
    Public Function PAR_AddWallPressure(ByRef botx As Double, ByRef boty As Double, ByRef topx As Double, ByRef topy As Double, ByRef sep As String, ByRef id As Integer, ByRef ObjName As String, ByRef DML As Double) As String
        Dim a As String
        a = ""
        a = a _
          & sep _
          & sep & "TRAPEZOID" _
          & ObjName _
          & "," & boty _
          & "," & Math.Round(topy * DML, 10) _
          & "," & botx _
          & "," & Math.Round(topx * DML, 10) _
          & vbCrLf
        Return a
    End Function
    ''' <summary>
    ''' Chooses the label and modulus text for a wall's material and writes them into WinMatNames
    ''' and WinMatE. As a side effect, tWall's material indices may be lowered.
    ''' </summary>
    Public Sub WINPARA_SetDefaultWallMaterial(ByRef tWall As WallDesign.Wall, ByRef MatI As Integer, ByRef WinMatNames As String, ByRef WinMatE As String, ByRef ConstMat() As MaterialRoutines.Material, ByRef SteelMat() As MaterialRoutines.Material, ByVal AnalysisType As Integer, ByRef BeamsMat() As MaterialRoutines.Material, ByRef ConcreteSteel() As MaterialRoutines.Material)

        ' Indices above an array's upper bound are clamped to it so the lookups below stay in
        ' range; values below zero are left as they are, and TimberMatIndex is not clamped.
        If tWall.ConcMatIndex > ConstMat.GetUpperBound(0) Then
            tWall.ConcMatIndex = ConstMat.GetUpperBound(0)
        End If
        If tWall.SteelMatIndex > SteelMat.GetUpperBound(0) Then
            tWall.SteelMatIndex = SteelMat.GetUpperBound(0)
        End If
        If tWall.ConcSteelIndex > ConcreteSteel.GetUpperBound(0) Then
            tWall.ConcSteelIndex = ConcreteSteel.GetUpperBound(0)
        End If


        ' For every analysis type except 2, the choice depends on wall type and class index; type
        ' 2 uses only the steel-or-concrete split in the Else branch.
        If AnalysisType <> 2 Then
            Dim POSSIBLECONCN As Boolean
            ' POSSIBLECONCN becomes True for wall type 10, or for type 0 with class index 78 or
            ' 172. Assigning 1 to a Boolean stores True, and comparing False with 0 below
            ' evaluates to True.
            If tWall.WallType = 0 Then
                If tWall.WallTypeClassIndex = 78 Or tWall.WallTypeClassIndex = 172 Then
                    POSSIBLECONCN = 1
                End If
            ElseIf tWall.WallType = 10 Then
                POSSIBLECONCN = 1
            End If

            If POSSIBLECONCN = 0 Then
                If tWall.WallType = 4 Then
                    WinMatNames = "CONC." & tWall.ConcMatIndex & "," & ConstMat(tWall.ConcMatIndex).Name
                    WinMatE = CStr(tWall.Econc)
                ElseIf tWall.WallType = 6 Then
                    WinMatNames = "Beam"
                    WinMatE = CStr(tWall.UserBeams(0).ElasticModulus)
                ElseIf tWall.WallType = 7 Then
                    WinMatNames = "CONC." & 0 & "," & ConstMat(0).Name
                Else

                    ' Steel with Esteel is the default; types 0, 2 and 3 switch to the concrete
                    ' material and Econc when reinforcement is on.
                    WinMatNames = "STEEL" & tWall.SteelMatIndex & "," & SteelMat(tWall.SteelMatIndex).Name
                    WinMatE = CStr(tWall.Esteel)
                    If tWall.WallType = 2 Or tWall.WallType = 3 Or tWall.WallType = 0 Then
                        If tWall.UseReinforcement Then
                            WinMatNames = "CONC." & tWall.ConcMatIndex & "," & ConstMat(tWall.ConcMatIndex).Name
                            WinMatE = CStr(tWall.Econc)
                        End If
                    End If
                End If
            Else

                ' In this branch, class index 174 can only occur with wall type 10 and selects
                ' steel. Every other case takes the BeamsMat entry at TimberMatIndex, together
                ' with that entry's own modulus.
                If tWall.WallTypeClassIndex = 174 Then
                    WinMatNames = "STEEL" & tWall.SteelMatIndex & "," & SteelMat(tWall.SteelMatIndex).Name
                    WinMatE = CStr(tWall.Esteel)
                Else
                    WinMatNames = "TIMBER" & tWall.TimberMatIndex & "," & BeamsMat(tWall.TimberMatIndex).Name
                    WinMatE = CStr(BeamsMat(tWall.TimberMatIndex).ElasticModulus)

                End If
            End If

        Else
            ' Under analysis type 2, only wall types 1, 8 and 9 use steel; every other type uses
            ' concrete.
            If tWall.WallType = 1 Or tWall.WallType = 8 Or tWall.WallType = 9 Then
                WinMatNames = "STEEL" & tWall.SteelMatIndex & "," & SteelMat(tWall.SteelMatIndex).Name
                WinMatE = CStr(tWall.Esteel)
            Else

                WinMatNames = "CONC." & tWall.ConcMatIndex & "," & ConstMat(tWall.ConcMatIndex).Name
                WinMatE = CStr(tWall.Econc)
            End If

        End If

        ' Commas become underscores and the label is cut to at most 8 characters; Math.Min keeps
        ' Substring in range for short labels. E.g. "CONC.2,C25" becomes "CONC.2_C", while "Beam"
        ' stays whole.
        WinMatNames = WinMatNames.Replace(",", "_")
        Dim len As Integer = Math.Min(WinMatNames.Length, 8)
        WinMatNames = WinMatNames.Substring(0, len)


    End Sub


End Module
