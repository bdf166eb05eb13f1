' Turns one imported pile record into pile settings and cross-section objects, with helpers for
' concrete grade, drilling fluid, project details and the map reference point.
' ImportPileNonHelicalSection reads the record's installation method, shape and material to choose
' a section type code. It then builds a steel section, a concrete section, or a series of
' step-taper pipes, and passes each one through addConcreteSectiontoNonhelical. Concrete grades
' are matched against, or added to, the shared ModMain.Concrete array through an index that the
' caller carries by reference from one call to the next. ImportLocationSiteToMapRef copies MyI's
' Author, Comments and Reference, so calling SetProjectInfoFromInfo first fills in the city and
' country.
Imports System.Text.RegularExpressions

Partial Module MOD_ImportDingo


    Partial Public Class DingoImporter

        ' Pile.PrecastTypeDriven codes: 1 the precast driven pile, as the twin borehole import sets it.
        Private Enum PrecastPileSeriesType
            Square = 1
        End Enum
        ' BoringRecord.HammerType codes. No file gives their numbers: the automatic (motorized)
        ' hammer is 0, HammerType's default and the first of the hammer types the older SPT copy lists.
        Private Enum SptHammerTypeEnum
            Motorized = 0
        End Enum

        ''' <summary>
        ''' Returns a list of converted sections: one for a plain pile, several for a step-taper
        ''' pile. It also sets the install method, tip plug, ground elevation and angle on o.MyPile.
        ''' Record lengths are multiplied by 100 and areas by 10000 before going into the section,
        ''' and names multiply the height by a further 10. iCONC is the last concrete slot used; it
        ''' is updated whenever a new grade is written.
        ''' </summary>
        Public Function ImportPileNonHelicalSection(ByRef p As DingoPile, ByRef o As MOD_PileClass.Pile, ByRef b As BoringHelpers.Boring, ByRef iCONC As Integer) As Object
            Dim rebarMaterial As Boolean = True
            Dim iType As Integer = 0
            Dim cs As New ConcreteSection(iType)
            Dim secType As Integer
            Dim sb As New SteelBeamXml.SteelBeamSection
            sb.Type = 0
            If p.Material.ToLower.StartsWith("conc") Then
                rebarMaterial = True
            End If
            o.MyPile.Name = p.Id
            ' Section type codes as the branches below use them: 0 rectangular, 4 circular (the
            ' default), 7 hollow, 8 octagonal, 9 steel.
            secType = 4
            cs.Name = p.Id

            ' Matching is case-insensitive and on the start of the string. A method that is not
            ' bored, drilled, driven or CFA leaves PileInstallMethod as it was.
            If p.InstallationMethod.ToLower.StartsWith("bored") Or p.InstallationMethod.ToLower.StartsWith("drill") Then
                o.MyPile.PileInstallMethod = MOD_PileSettlementAnalysis.PileInstallMethodType.Drilled
            End If
            Dim ilayering As Integer = 0
            Dim hasInternalConcrete As Boolean = False


            If p.InstallationMethod.ToLower.StartsWith("driven") Then
                o.MyPile.PileInstallMethod = MOD_PileSettlementAnalysis.PileInstallMethodType.DrivenOpen
                o.MyPile.PileTipPlugCondition = MOD_PileSettlementAnalysis.PileTipPlugConditionType.Plugged
                If p.InstallationMethod.ToLower.Contains("precast") Then
                    o.MyPile.IsPermanent = True
                    secType = 0
                    o.MyPile.PrecastTypeDriven = PrecastPileSeriesType.Square
                ElseIf p.InstallationMethod.ToLower.Contains("fill") And p.InstallationMethod.ToLower.Contains("conc") Then
                    hasInternalConcrete = True
                End If
                ' In VB a Nothing string equals "", so a missing shape skips this test without an
                ' error.
                If p.Shape <> "" AndAlso p.Shape.ToLower.StartsWith("circ") Then
                    secType = 4
                    sb.Type = 1
                End If
                If p.Material.ToLower.StartsWith("steel") Then
                    secType = 9
                End If
                ' This switches to the layered branch, which builds a series of growing pipes
                ' instead of one section.
                If p.InstallationMethod.ToLower.Contains("step taper") Then
                    ilayering = 1
                End If

                ' These tests run after the steel test, so a square, rectangular or octagonal
                ' shape replaces code 9 even when the material is steel. Because "square"/"rect"
                ' is tested last, it wins over "oct" if both appear.
                If rebarMaterial = True AndAlso p.Shape IsNot Nothing Then
                    If p.Shape.ToLower.StartsWith("oct") Then
                        secType = 8
                    End If
                    If p.Shape.ToLower.Contains("square") Or p.Shape.ToLower.Contains("rect") Then
                        secType = 0
                    End If
                End If

            End If

            If p.InstallationMethod.ToLower.StartsWith("cfa") Then
                o.MyPile.PileInstallMethod = MOD_PileSettlementAnalysis.PileInstallMethodType.Cast_in_place_pile_using_hollow_stem_auger
            End If


            ' Without a ground level, the pile head takes the elevation of Layers(1) of the
            ' boring.
            If p.GroundLevel Is Nothing Then
                o.MyPile.Z = b.Layers(1).EL

            Else
                o.MyPile.Z = p.GroundLevel
            End If

            o.MyPile.Angle = 90
            ' Strength and stiffness come from the first steel material. The layered branch does
            ' the same for each of its pipes.
            sb.Fy = ModMain.Steel(0).Fb
            sb.E = ModMain.Steel(0).E


            Dim cSections As New List(Of Object)
            Select Case ilayering
                Case 0
                    Select Case secType
                        Case 9
                            ' sb.Type is 0 (H-section) unless a circular driven shape set it to 1
                            ' (pipe).
                            Select Case sb.Type
                                Case 0
                                    ' The name uses the record's raw values while the dimensions
                                    ' are scaled. For example, 0.3 by 0.3 gives the name "HE
                                    ' 0.3x0.3" with D = bf = 30.
                                    sb.Name = "HE " & p.Dimension & "x" & p.BaseDimension
                                    sb.Section = sb.Name
                                    sb.D = (p.Dimension * 100)
                                    sb.bf = (p.BaseDimension * 100)
                                    sb.A = (p.ShaftArea * 10000)
                                    If Not p.WallThickness Is Nothing Then
                                        sb.tf = (p.WallThickness * 100)
                                        sb.tw = (p.WallThickness * 100)
                                    End If
                                    ' With no usable wall thickness, the flange thickness is
                                    ' solved from the area. If no solution exists,
                                    ' GetFlangeThickness throws, and nothing here catches it.
                                    If sb.tf = 0 Then
                                        sb.tf = GetFlangeThickness(sb)
                                        sb.tw = sb.tf
                                    End If
                                    SetHsteelBeamProperties(sb)
                                Case 1
                                    ' The pipe wall is taken from the wall thickness, then
                                    ' back-solved from the shaft area, and finally set to 1.25 if
                                    ' both give 0.
                                    Dim dPipe As Double = p.Dimension * 100
                                    Dim tPipe As Double = 0.0
                                    If Not p.WallThickness Is Nothing Then
                                        tPipe = p.WallThickness * 100
                                    End If
                                    If tPipe = 0 And Not p.ShaftArea Is Nothing Then
                                        sb.A = (p.ShaftArea * 10000)
                                        tPipe = GetPipeThickness(dPipe, sb.A)


                                    End If
                                    If tPipe = 0 Then
                                        tPipe = 1.25
                                    End If
                                    ' The name rounds to one decimal with .NET's default to-even
                                    ' rounding. A 61 by 1.25 pipe is named "CHS61x1.2" while tP
                                    ' stays 1.25.
                                    sb.Name = "CHS" & Math.Round(dPipe, 1) & "x" & Math.Round(tPipe, 1)
                                    sb.tP = tPipe
                                    CalculateSteelbeamPipe(sb, dPipe, tPipe)
                            End Select
                            cs.SteelSecHasConc = False
                            Dim psb As New PositionedSteelBeam
                            psb.SteelSection = sb
                            cs.SteelBeams = New List(Of PositionedSteelBeam)
                            cs.SteelBeams.Add(psb)
                            cs.Type = secType
                            ' For a concrete-filled pipe, the concrete height is the inside
                            ' diameter, sb.D minus two walls.
                            If sb.Type = 1 Then
                                If hasInternalConcrete Then
                                    cs.Height = sb.D - 2 * sb.tP
                                    cs.SteelSecHasConc = True
                                End If
                            End If
                        Case Else
                            ' A missing size defaults to 0.6 for circular or octagonal sections,
                            ' or to a 0.36 by 0.36 square otherwise.
                            If p.Dimension Is Nothing Then
                                If secType = 4 OrElse secType = 8 Then
                                    'depth
                                    p.Dimension = 0.6

                                Else
                                    p.Dimension = 0.36
                                    p.BaseDimension = 0.36

                                End If

                            End If
                            cs.Height = p.Dimension * 100
                            cs.Type = secType
                            cs.ShearSpacingVertical = 15
                            cs.ShearRebar = CountryLookup.Rebars(2)
                            ' A positive wall thickness turns the section hollow (code 7). For
                            ' example, a 0.6 diameter with 0.1 walls gives Height 60 and Dinside
                            ' 60 − 20 = 40.
                            If p.WallThickness IsNot Nothing AndAlso p.WallThickness > 0 Then
                                Try
                                    Dim wt As Double = p.WallThickness * 100
                                    If wt > 0 Then
                                        secType = 7
                                        cs.WebThickness = wt
                                        cs.FlangeThickness = wt
                                        cs.Dinside = cs.Height - 2 * wt

                                    End If
                                Catch ex As Exception

                                End Try
                            End If


                            ' This tests the possibly updated secType, so a hollow section takes
                            ' the Case 7 branch, and cs.Type is set again there.
                            Select Case secType
                                Case 4, 8
                                    '3. Solid circular sections
                                    cs.Name = GREEK_PHI & Math.Round(cs.Height * 10, 1)

                                    ' The circular name scales the height by 10: Height 60 gives
                                    ' Φ600. Only the top rebar layer is filled for round sections.
                                    cs.RStop(0).Position2 = 8
                                    cs.RStop(0).CentreCoord = 10

                                    cs.RStop(0).Bar = CountryLookup.Rebars(8)
                                    cs.Type = secType

                                    ' A Gewi bar material keeps the concrete section and replaces
                                    ' the steel list with a single bar, making the section
                                    ' composite (type 9 with concrete).
                                    If p.Material.ToLower.Contains("gewi thread bar") Then
                                        cs.Name &= " Gewi thread bar 50mm"
                                        cs.UseUserRebars = True


                                        Dim rfl As New ReinforcementLayer
                                        Dim sb1 As New SteelBeamXml.SteelBeamSection
                                        ' The wall of 2.5 is half the diameter of 5, so the pipe
                                        ' formula yields a solid 50 mm round bar.
                                        SteelBeamHelpers.CalculateSteelbeamPipe(sb1, 5, 2.5)
                                        sb1.Fy = 550
                                        sb1.E = ModMain.Steel(0).E
                                        sb1.Name = "Gewi thread bar 50mm"
                                        sb1.Type = 5
                                        Dim psb1 As New PositionedSteelBeam
                                        psb1.SteelSection = sb1
                                        cs.SteelBeams = New List(Of PositionedSteelBeam)

                                        cs.SteelBeams.Add(psb1)
                                        cs.Type = 9
                                        cs.SteelSecHasConc = True
                                    Else
                                    End If


                                Case 7
                                    cs.Name = GREEK_PHI & Math.Round(cs.Height * 10, 1)

                                    cs.RStop(0).Position2 = 8
                                    cs.RStop(0).CentreCoord = 10

                                    cs.RStop(0).Bar = CountryLookup.Rebars(8)
                                    cs.Type = secType

                                ' BaseDimension sets both the width and the web thickness. 0.36
                                ' gives 36 and the name "RE360x360". Top and bottom rebar layers
                                ' are filled alike.
                                Case Else
                                    cs.FlangeWidth = p.BaseDimension * 100
                                    cs.WebThickness = p.BaseDimension * 100

                                    cs.Name = "RE" & Math.Round(cs.Height * 10, 1) & "x" & Math.Round(cs.FlangeWidth * 10, 1)

                                    cs.RStop(0).Position2 = 4
                                    cs.RStop(0).CentreCoord = 10

                                    cs.RStop(0).Bar = CountryLookup.Rebars(8)


                                    cs.RSbot(0).Position2 = 4
                                    cs.RSbot(0).CentreCoord = 10

                                    cs.RSbot(0).Bar = CountryLookup.Rebars(8)
                                    cs.Type = 0
                            End Select

                            '5a. Define grade from DB concrete strength class

                            cs.ConcMatIndex = Math.Max(iCONC, 0)

                            ' Method 2: If ConcreteStrengthClass already contains just numbers
                            If Not p.ConcreteStrengthClass Is Nothing AndAlso p.ConcreteStrengthClass <> "" Then
                                ' The index starts at the caller's last slot, clamped to 0. A
                                ' matching grade replaces it, and an unknown grade is written to
                                ' slot iCONC+1.
                                Try

                                    Dim concreteVal As Double
                                    ' A plain number such as "30" is used as Fc directly.
                                    If Double.TryParse(p.ConcreteStrengthClass, concreteVal) Then
                                        Dim fc As Double = concreteVal
                                        Dim hasConc As Boolean = False
                                        ' The loop does not stop at the first match, so if several
                                        ' materials share this Fc, the last one is used.
                                        For i = 0 To ModMain.Concrete.GetUpperBound(0)
                                            If ModMain.Concrete(i).Fc = fc Then
                                                hasConc = True
                                                cs.ConcMatIndex = i
                                            End If
                                        Next
                                        ' If slot iCONC+1 already exists, that entry is
                                        ' overwritten. Only beyond the end does the array grow by
                                        ' one, seeded with a copy of the previous material.
                                        If hasConc = False Then
                                            iCONC += 1
                                            If iCONC > ModMain.Concrete.GetUpperBound(0) Then
                                                Dim jj As Integer = ModMain.Concrete.GetUpperBound(0)
                                                jj += 1
                                                ReDim Preserve ModMain.Concrete(jj)
                                                Copy_Material(ModMain.Concrete(jj - 1), ModMain.Concrete(jj))
                                                ModMain.Concrete(jj).Name = p.ConcreteStrengthClass
                                                iCONC = jj
                                            End If
                                            ModMain.Concrete(iCONC).Name = "C" & fc
                                            ModMain.Concrete(iCONC).Fc = fc
                                            ' Stiffness comes from strength: Fc 30 gives 22000 ×
                                            ' 3^0.3 ≈ 30589.
                                            ModMain.Concrete(iCONC).E = 22000 * ((ModMain.Concrete(iCONC).Fc / 10) ^ 0.3)
                                            cs.ConcMatIndex = iCONC
                                        End If
                                    Else
                                        ' The first two characters are converted implicitly, so
                                        ' "30/37" gives 30. If they are not numeric, as in a class
                                        ' starting with a letter, or the string has fewer than two
                                        ' characters, the conversion throws, and the Catch keeps
                                        ' the starting index.
                                        Dim concreteVall As Double = p.ConcreteStrengthClass.Substring(0, 2)

                                        If Double.TryParse(concreteVall, concreteVal) Then
                                            Dim hasConc As Boolean = False

                                            For i = 0 To ModMain.Concrete.GetUpperBound(0)
                                                If ModMain.Concrete(i).Fc = concreteVall Then
                                                    hasConc = True
                                                    cs.ConcMatIndex = i
                                                End If
                                            Next

                                            If hasConc = False Then
                                                iCONC += 1

                                                If iCONC > ModMain.Concrete.GetUpperBound(0) Then
                                                    Dim jj As Integer = ModMain.Concrete.GetUpperBound(0)
                                                    jj += 1
                                                    ReDim Preserve ModMain.Concrete(jj)
                                                    Copy_Material(ModMain.Concrete(jj - 1), ModMain.Concrete(jj))
                                                    ModMain.Concrete(jj).Name = p.ConcreteStrengthClass
                                                    iCONC = jj
                                                End If

                                                ModMain.Concrete(iCONC).Name = "C" & concreteVall
                                                ModMain.Concrete(iCONC).Fc = concreteVall
                                                ModMain.Concrete(iCONC).E = 22000 * ((ModMain.Concrete(iCONC).Fc / 10) ^ 0.3)
                                                cs.ConcMatIndex = iCONC
                                            End If
                                        End If


                                    End If


                                Catch ex As Exception


                                End Try

                            ElseIf Not p.ConcreteDesignClass Is Nothing AndAlso p.ConcreteDesignClass <> "" Then
                                ' A design class such as "C30/37" gives 30 through the pattern. A
                                ' result of 0 means no match, and the index is left unchanged.
                                Dim cf As Double? = ExtractConcreteStrength(p.ConcreteDesignClass)
                                Dim fc As Double = cf

                                If fc > 0 Then
                                    Dim hasConc = False


                                    For i = 0 To ModMain.Concrete.GetUpperBound(0)
                                        If ModMain.Concrete(i).Fc = fc Then
                                            hasConc = True
                                            cs.ConcMatIndex = i
                                        End If
                                    Next

                                    If hasConc = False Then
                                        iCONC += 1
                                        If iCONC > ModMain.Concrete.GetUpperBound(0) Then
                                            Dim j As Integer = ModMain.Concrete.GetUpperBound(0)
                                            j += 1
                                            ReDim Preserve ModMain.Concrete(j)
                                            Copy_Material(ModMain.Concrete(j - 1), ModMain.Concrete(j))
                                            ModMain.Concrete(j).Name = p.ConcreteStrengthClass
                                            iCONC = j
                                        End If
                                        ModMain.Concrete(iCONC).Name = "C" & fc
                                        ModMain.Concrete(iCONC).Fc = fc
                                        ModMain.Concrete(iCONC).E = 22000 * ((ModMain.Concrete(iCONC).Fc / 10) ^ 0.3)
                                        cs.ConcMatIndex = iCONC
                                    End If
                                End If


                            End If
                            ' The area and the rebar layer areas are computed last, once the
                            ' geometry and bars are all set.
                            cs.Area = cs.ReturnGrossConcreteArea
                            cs.SetReinforcementLayerAreas()
                    End Select

                    cSections.Add(addConcreteSectiontoNonhelical(cs))
                    Return cSections
                Case 1
                    ' The pile length from head to base is split into pieces of 3.66. For example,
                    ' 10 − (−8) = 18 gives CInt(4.92) = 5 sections, and any length gives at least
                    ' one.
                    Dim length As Double = o.MyPile.Z - p.BaseLevel
                    Dim nLayers As Integer = Math.Max(CInt(length / 3.66), 1)
                    For il = 1 To nLayers
                        Dim cstp As New ConcreteSection(0)
                        Dim baseSec As New SteelBeamXml.SteelBeamSection
                        baseSec.Fy = ModMain.Steel(0).Fb
                        baseSec.E = ModMain.Steel(0).E
                        ' The diameter grows by 2.5 per section with a fixed 2.5 wall: 24, 26.5,
                        ' 29 and so on.
                        Dim sectionDia As Double = 24 + (il - 1) * 2.5
                        Dim sectionThickness As Double = 2.5
                        baseSec.Name = "CHS" & Math.Round(sectionDia, 1) & "x" & Math.Round(sectionThickness, 1)
                        baseSec.tP = sectionThickness

                        SteelBeamHelpers.CalculateSteelbeamPipe(baseSec, sectionDia, sectionThickness)

                        cstp.SteelSecHasConc = False
                        Dim psb As New PositionedSteelBeam
                        psb.SteelSection = baseSec
                        cstp.SteelBeams = New List(Of PositionedSteelBeam)
                        cstp.SteelBeams.Add(psb)
                        cstp.Type = secType

                        ' The name has no space before CHS, for example "Section 2CHS26.5x2.5".
                        cstp.Name = "Section " & il & "CHS" & Math.Round(sectionDia, 1) & "x" & Math.Round(sectionThickness, 1)
                        cSections.Add(addConcreteSectiontoNonhelical(cstp))
                    Next
                    Return cSections
            End Select


            Return Nothing


        End Function
        ''' <summary>
        ''' Returns the two digits after "C" in a "Cxx/yy" pattern found anywhere in the text,
        ''' ignoring case. "Grade c32/40" gives 32. A grade with three digits or one digit, no
        ''' match, or a Nothing text returns 0.
        ''' </summary>
        Function ExtractConcreteStrength(ByVal text As String) As Double?
            Try
                Dim pattern As String = "C(\d{2})/\d{2}"
                Dim concreteMatch As Match = Regex.Match(text, pattern, RegexOptions.IgnoreCase)

                If concreteMatch.Success Then

                    Return Double.Parse(concreteMatch.Groups(1).Value)
                Else

                    Return 0
                End If

            Catch ex As Exception

                Return 0
            End Try

        End Function

        ''' <summary>
        ''' Matching is case-insensitive and on substrings. "bent" is tested before "poly", so text
        ''' containing both counts as bentonite. Anything else, including Nothing, counts as water.
        ''' </summary>
        Public Function RecognizeDrillingFluid(ByRef s As String) As Integer
            'Bentonite=1      Polymer=2           Water=0
            Dim iDFluid As Integer = DrillingFluidType.Water
            If s Is Nothing Then Return DrillingFluidType.Water
            Dim sl As String = s.ToLower
            If sl.Contains("bent") Then
                iDFluid = DrillingFluidType.Bentonite
            ElseIf sl.Contains("poly") Then
                iDFluid = DrillingFluidType.Polymer
            Else
                iDFluid = DrillingFluidType.Water
            End If

            Return iDFluid
        End Function
        ''' <summary>
        ''' The record's location goes into Comments. The reference is "UK" unless the location
        ''' contains "usa" anywhere, in any case.
        ''' </summary>
        Public Sub SetProjectInfoFromInfo(ByRef d As DingoFile, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ResetProjectInfo(MyI, 2)
            MyI.Name = d.ProjectInfo.Name
            MyI.MyYear = d.ProjectInfo.Year
            MyI.Comments = d.ProjectInfo.Location
            MyI.Reference = "UK"
            If MyI.Comments.ToLower.Contains("usa") Then
                MyI.Reference = "USA"
            End If
            MyI.Description = d.ProjectInfo.Remarks
        End Sub
        ''' <summary>
        ''' Solves the flange thickness of an H-section whose web is as thick as its flanges, from
        ''' B, H and the area A. A = 2·B·t + (H − 2t)·t gives 2t² − (2B + H)t + A = 0, so t = (a ±
        ''' √(a² − 8A))/4.
        ''' </summary>
        Public Shared Function GetFlangeThickness(ByVal bm As SteelBeamXml.SteelBeamSection) As Double
            Dim B As Double = bm.bf
            Dim H As Double = bm.D
            Dim RealArea As Double = bm.A
            Dim a As Double = 2 * B + H
            Dim discriminant As Double = a * a - 8 * RealArea

            If discriminant < 0 Then
                Throw New Exception("No real solution for flange thickness")
            End If

            Dim tf1 As Double = (a + Math.Sqrt(discriminant)) / 4
            Dim tf2 As Double = (a - Math.Sqrt(discriminant)) / 4

            ' The smaller positive root is preferred. For B = H = 20 and A = 58: a = 60, √3136 =
            ' 56, so tf2 = 1 and tf1 = 29, and 1 is returned.
            If tf2 > 0 Then
                Return tf2
            ElseIf tf1 > 0 Then
                Return tf1
            Else
                Throw New Exception("No positive solution for flange thickness")
            End If
        End Function
        ''' <summary>
        ''' Sets the map reference from the first location with usable coordinates. If none
        ''' qualifies, m is left unchanged.
        ''' </summary>
        Public Sub ImportLocationSiteToMapRef(ByRef d As DingoFile, ByRef m As MapDataHelpers.MapData, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            For Each loc As DingoLocation In d.Locations
                Dim easting As Double
                Dim northing As Double
                ' Nothing compares equal to "" here. Both coordinates must be present and parse as
                ' numbers.
                If Not loc Is Nothing AndAlso (loc.Easting <> "" And loc.Northing <> "") AndAlso (Double.TryParse(loc.Easting, easting) And Double.TryParse(loc.Northing, northing)) Then
                    m.Address = MyI.Author
                    m.City = MyI.Comments
                    m.Country = MyI.Reference
                    ' Easting and northing are read as British National Grid values and converted
                    ' to WGS84 latitude and longitude.
                    Dim ConvertedCoord As OSGBToWGS84PreciseConverter.Coordinate = New OSGBToWGS84PreciseConverter().ConvertOSGBToWGS84(easting, northing)

                    m.RefLatitude = ConvertedCoord.Latitude
                    m.RefLongitude = ConvertedCoord.Longitude
                    ' Only the first qualifying location is used; later ones are ignored.
                    Exit For
                End If
            Next
        End Sub
    End Class
End Module
