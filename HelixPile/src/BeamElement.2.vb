' Models a pile section made of one steel beam, optionally encased in a circular concrete section
' whose diameter is held in Depth. Its methods derive side width, perimeter and cross-sectional
' area, draw the section and side view, write and read the section as XML, and convert to and from
' a SectionModule.ConcreteSection. With interpolate, DD or a scale other than 1, values are
' blended linearly between a base section in CountryLookup.NonHelicalSections (scale 0) and this
' element (scale 1). Beam, Depth, ConcreteId and HasConcreteSection are the shared state, and
' SectionConcreteSection is rebuilt from them by ParametrizationConcreteSection.
Partial Friend Class BeamElement
    Inherits HelixPile.ParentSection

    ' SteelBeamSection.Type codes as the beam library loads them: 0 the I shapes (HEA, IPE), 2 a
    ' channel or tee (U), 1 the pipe (NA: no orientation, the D and tP of RescaleSteelPipe).
    Private Enum SteelBeamType
        ''' <summary>
        ''' HEA and IPE share the value 0, so a comparison against either one matches the same
        ''' beams.
        ''' </summary>
        HEA = 0
        IPE = 0
        U = 2
        NA = 1
    End Enum
    ' ConcreteSection.Type 4: the circular section (FlangeWidth = Height, area and inertia of a disc).
    Private Enum SectionConcreteTypes
        Circular = 4
    End Enum


    Public Overrides Function getDside(Optional scale As Single = 1, Optional sectionIndex As Integer = 0, Optional interpolate As Boolean = False) As Object

        If interpolate Then
            ' Linear blend from the base section's D to Beam.D: base 300, beam 500, scale 0.5
            ' gives 0.5*(500-300)+300 = 400.
            getDside = CSng(scale * (Beam.D - CountryLookup.NonHelicalSections(sectionIndex).CrossSectionModels.D) + CountryLookup.NonHelicalSections(sectionIndex).CrossSectionModels.D)
        Else
            Dim dd As Single

            If Beam.Type = SteelBeamType.HEA Or Beam.Type = SteelBeamType.IPE Or Beam.Type = SteelBeamType.U Then
                Dim tempRot As Single = Beam.Rotation * Math.PI / 180
                ' Width seen from the side is the projection of the D by bf rectangle: Rotation 90
                ' with D 300 and bf 150 gives about 0*300 + 1*150 = 150.
                dd = Math.Abs(Math.Cos(tempRot)) * Beam.D + Math.Abs(Math.Sin(tempRot)) * Beam.bf
            Else
                dd = Beam.D
            End If

            If HasConcreteSection = True Then
                ' Concrete encasement of diameter Depth can be wider than the steel, so the larger
                ' of the two governs.
                getDside = Math.Max(Depth, dd)
            Else
                getDside = dd
            End If
        End If

    End Function

    ''' <summary>
    ''' Same result as getDside, but the base section list is passed in and its baseDiameter is
    ''' blended instead of D.
    ''' </summary>
    Public Function getDsideWiz(ByRef NonHelicalSections As List(Of Object), Optional scale As Single = 1, Optional sectionIndex As Integer = 0, Optional interpolate As Boolean = False) As Object

        If interpolate Then
            getDsideWiz = CSng(scale * (Beam.D - NonHelicalSections(sectionIndex).CrossSectionModels.baseDiameter) + NonHelicalSections(sectionIndex).CrossSectionModels.baseDiameter)
        Else
            Dim dd As Single

            ' Both branches give Beam.D, so rotation is not applied here.
            If Beam.Type = SteelBeamType.NA Then
                dd = Beam.D
            Else
                dd = Beam.D
            End If

            If HasConcreteSection = True Then
                getDsideWiz = Math.Max(Depth, dd)
            Else
                getDsideWiz = dd
            End If
        End If

    End Function

    Public Overrides Function getPerimeter(Optional scale As Single = 1, Optional sectionIndex As Integer = 0, Optional interpolate As Boolean = False) As Object
        ' Circumference of the concrete disc; it is zeroed without concrete so that the steel
        ' perimeter alone is returned.
        Dim DD As Single = Math.PI * Depth

        If HasConcreteSection = False Then DD = 0

        getPerimeter = Math.Max(DD, SteelBeamHelpers.steelBeamPerimeter(Beam))
    End Function

    Public Function getVolume(solid As Boolean, Optional scale As Single = 1, Optional sectionIndex As Integer = 0, Optional interpolate As Boolean = False) As Object

        If interpolate Then
            Dim sP = Beam

            ' DD0, DD1 and DD2 blend outer steel diameter, wall thickness and concrete diameter
            ' between the base section and this element, using the same formula as getDside.
            Dim DD0 = scale * (sP.D - CountryLookup.NonHelicalSections(sectionIndex).getD) + CountryLookup.NonHelicalSections(sectionIndex).getD
            Dim DD1 = scale * (-CountryLookup.NonHelicalSections(sectionIndex).getTp + sP.tP) + CountryLookup.NonHelicalSections(sectionIndex).getTp
            Dim DD2 = scale * (-CountryLookup.NonHelicalSections(sectionIndex).Depth + Depth) + CountryLookup.NonHelicalSections(sectionIndex).Depth
            If Not HasConcreteSection Then DD2 = 0


            ' Ring area of a hollow pipe: DD0 100 and DD1 10 give pi*(10000-6400)/4, about 2827.
            Dim vol As Single = Math.PI * DD0 ^ 2 / 4 - Math.PI * (DD0 - DD1 * 2) ^ 2 / 4

            If solid = True Then vol = Math.PI * DD0 ^ 2 / 4

            ' A concrete disc at least as wide as the steel replaces the result with the full disc
            ' area; a smaller positive one is added to the ring area unless solid was asked for.
            If DD2 >= DD0 Then
                vol = Math.PI * DD2 ^ 2 / 4
            ElseIf DD2 < DD0 And DD2 > 0 And solid = False Then
                vol += Math.PI * DD2 ^ 2 / 4
            End If

            getVolume = vol
        Else
            ' Without interpolation the area comes from getAbearing.
            getVolume = getAbearing(solid) 'Calculates the Abearing.
        End If

    End Function

    Public Overrides Function cloneMe() As Object
        Dim S As New BeamElement(Name)
        S.SectionType = Me.SectionType
        S.Depth = Depth
        S.ConcreteId = Me.ConcreteId
        S.HasConcreteSection = Me.HasConcreteSection
        S.Beam = Me.Beam
        ' Gives the clone its own SectionConcreteSection, built from the copied fields rather than
        ' shared with this element.
        S.ParametrizationConcreteSection()
        cloneMe = S
    End Function

    Public Overrides Sub DrawSection(ByRef PictureBox1 As PictureBox, ByRef e As Graphics, Optional scale As Single = 1, Optional dp As Integer = 0, Optional DD As Boolean = False)

        ' SteelGraphics must be defined before inputDrawdata, and rendering draws whatever was
        ' last input.
        Call SteelGraphics.define(PictureBox1, PictureBox1.BackColor, True)

        If DD = True Then
            ' Concrete diameter blended from CrossSectionModels(1).D of base section dp toward
            ' Depth by scale; getSteelSection blends the pipe in the same way.
            Dim DDtemp = CountryLookup.NonHelicalSections(dp).CrossSectionModels(1).D + (Depth - CountryLookup.NonHelicalSections(dp).CrossSectionModels(1).D) * scale

            Dim o1 As SteelBeamXml.SteelBeamSection = getSteelSection(scale, dp)

            SteelGraphics.inputDrawdata(DDtemp, o1, HasConcreteSection)
        Else
            SteelGraphics.inputDrawdata(Depth, Beam, HasConcreteSection)
        End If

        SteelGraphics.rendering(e)

    End Sub

    Public Overrides Sub DrawSide(ByRef PictureBox1 As PictureBox, ByRef e As Graphics, ByRef lc As BufferedGraphics, zG As Single, xi As Single, di As Single, La As Single, za1 As Single, xi1 As Single, Optional DD As Boolean = False, Optional CircularSection As Integer = 0)

        Call SteelSideGraphics.define(PictureBox1, PictureBox1.BackColor, False, lc)

        If DD = True Then
            ' Depth and the base section D are multiplied by GeneralInfo.x, which is also passed
            ' on, before drawing.
            SteelSideGraphics.inputDrawdata(zG, xi, di, Depth * MOD_3D_Project.Project3D.GeneralInfo.x, Beam, CountryLookup.NonHelicalSections(CircularSection).CrossSectionModels(1).D, za1, xi1, La, MOD_3D_Project.Project3D.GeneralInfo.x, DD, CountryLookup.NonHelicalSections(CircularSection).D * MOD_3D_Project.Project3D.GeneralInfo.x)
        Else
            SteelSideGraphics.inputDrawdata(zG, xi, di, Depth * MOD_3D_Project.Project3D.GeneralInfo.x, Beam, Beam, za1, xi1, La, MOD_3D_Project.Project3D.GeneralInfo.x, Not DD, 1)
        End If
        SteelSideGraphics.Draw()

    End Sub

    Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
        'Write the relevant information of Type ER .
        x.WriteStartElement("Section") 'Section XML Node
        x.WriteAttributeString("ID", ID) 'ID attribute

        ' DiameterD stores Depth; Name, DiameterD, ConcreteId and SsteelSecHasConc are the element
        ' names that ReadFromXML matches.
        x.WriteElementString("Type", SectionType) 'Section Type
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem) 'Unit System

        x.WriteElementString("Name", Name)      'Name
        x.WriteElementString("DiameterD", Depth)    'Diameter
        x.WriteElementString("ConcreteId", ConcreteId) 'The concrete material Id 

        x.WriteElementString("SsteelSecHasConc", HasConcreteSection)

        'The Steel Beam properties
        SteelBeamXml.SteelBeamToXML(x, NameOf(Beam), Beam)

        x.WriteEndElement() 'End section
    End Sub

    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        'Receives the subXmlNodeList of the type ER
        'Reading from the list

        For Each xl1 As Xml.XmlNode In xL.ChildNodes  'xL contains Name, D and Material Id
            Select Case xl1.LocalName
                Case "Name"
                    Name = xl1.InnerText
                Case "DiameterD"
                    Depth = xl1.InnerText
                Case "ConcreteId"
                    ConcreteId = xl1.InnerText

                Case "SsteelSecHasConc"
                    HasConcreteSection = xl1.InnerText

                Case "SteelBeamModel"
                    SteelBeamXml.SteelBeamFromXML(xl1, "SteelSection", Beam)
            End Select
        Next

        ' Rebuilds the concrete section after every read field is set, so it reflects the loaded
        ' values.
        Call ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Must run after any change to Name, Depth, ConcreteId, HasConcreteSection or Beam;
    ''' ReadFromXML, cloneMe and ModifyUnits call it for that reason.
    ''' </summary>
    Public Sub ParametrizationConcreteSection() 'Calculates the 'SectionConcreteSection' from the section data
        ' Each call replaces the section with a new Circular one of diameter Depth that holds
        ' exactly one PositionedSteelBeam wrapping Beam.
        SectionConcreteSection = New SectionModule.ConcreteSection(0)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = SectionConcreteTypes.Circular
        SectionConcreteSection.ConcMatIndex = ConcreteId

        SectionConcreteSection.Height = Depth
        SectionConcreteSection.HasSteelBeams = True
        SectionConcreteSection.SteelSecHasConc = HasConcreteSection

        SectionConcreteSection.SteelBeams.Clear() '!!!!Clear the SteelBeam list

        Dim SBeam As SectionModule.PositionedSteelBeam = New SectionModule.PositionedSteelBeam
        SBeam.SteelSection = Beam
        SectionConcreteSection.SteelBeams.Add(SBeam)
    End Sub

    ''' <summary>
    ''' Reverse of ParametrizationConcreteSection; section must hold at least one steel beam, and
    ''' only the first one is taken.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef section As SectionModule.ConcreteSection)
        Name = section.Name
        Depth = section.Height 'The concrete diameter
        HasConcreteSection = section.SteelSecHasConc

        ConcreteId = section.ConcMatIndex

        Beam = section.SteelBeams(0).SteelSection

        ' SetFcFy acts on the stored SectionConcreteSection, not on the section passed in.
        SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)

        ' A beam with E of zero takes E from the first entry of CountryLookup.Steel.
        If Beam.E = 0 Then 'Assign E for BM
            Beam.E = CountryLookup.Steel(0).E
        End If

    End Sub

    ''' <summary>
    ''' Parameters are untyped, so they are converted at run time; SectionConcreteSection is not
    ''' rebuilt by this method.
    ''' </summary>
    Friend Sub WizardInput(outerDiameter, materialId, steelBeam, hasConcrete)
        Me.Depth = outerDiameter ' The concrete OuterDiameter (D)
        Me.ConcreteId = materialId ' The Material of the concrete
        Beam = steelBeam
        HasConcreteSection = hasConcrete

        If Beam.E = 0 Then 'Assign E for BM
            Beam.E = CountryLookup.Steel(0).E
        End If

    End Sub

    Public Function getConcreteSection(Optional WithSteel = False, Optional scale = 1) 'Returns the ConcreteSection

        ' With WithSteel, a copy is rescaled and returned; otherwise scale is ignored and the
        ' stored object itself is returned, so changes made by the caller reach this element.
        If WithSteel Then 'if withsteel input is true .
            Dim a0 As New SectionModule.ConcreteSection(0)
            SectionConcreteSection.Copy(a0) 'the concrete section is copied t the temp a0
            a0 = a0.RescaleSection(scale, False)
            getConcreteSection = a0
        Else
            getConcreteSection = SectionConcreteSection
        End If
    End Function

    Public Function getSteelSection(Optional scale As Single = 1, Optional CircularSectionId As Integer = 0, Optional forceCalculation As Boolean = False)
        ' The pipe is recalculated with D and tP blended from base section CircularSectionId
        ' toward Beam: base D 200, beam D 400, scale 0.25 gives 200+0.25*(400-200) = 250.
        If forceCalculation Or scale <> 1 Then


            Dim BM = Beam
            Call SteelBeamHelpers.CalculateSteelbeamPipe(BM, (-scale * (CountryLookup.NonHelicalSections(CircularSectionId).CrossSectionModels.D - Beam.D) + CountryLookup.NonHelicalSections(CircularSectionId).CrossSectionModels.D), (-scale * (CountryLookup.NonHelicalSections(CircularSectionId).CrossSectionModels.tP - Beam.tP) + CountryLookup.NonHelicalSections(CircularSectionId).CrossSectionModels.tP))


            getSteelSection = BM
        Else
            getSteelSection = Beam
        End If
    End Function

    Public Function isInternal()
        ' True only when concrete is present and Depth exceeds the steel size: for the pipe type
        ' both D and bf must be smaller, for other types only D.
        If HasConcreteSection = True Then
            If Beam.Type = SteelBeamType.NA Then
                'circular section
                If Depth > Beam.D And Depth > Beam.bf Then
                    isInternal = True
                Else
                    isInternal = False
                End If
            Else
                If Depth > Beam.D Then
                    isInternal = True
                Else
                    isInternal = False
                End If
            End If

        Else
            isInternal = False
        End If
    End Function

    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SteelBeamXml.ModifyUnits_SteelBeam(Beam, U, DoRound)

        ' Depth is scaled by U.Dx after the beam is converted, then the concrete section is
        ' rebuilt from the converted values.
        Depth *= U.Dx
        ParametrizationConcreteSection()
    End Sub

    Public Function getSteelBeamType()
        Return Beam.Type
    End Function

    Public Function getSteelbeam() As SteelBeamXml.SteelBeamSection
        Return Beam
    End Function
End Class
