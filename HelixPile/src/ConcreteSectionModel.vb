''' <summary>
''' Models a rectangular concrete pile section that can also hold embedded steel profiles,
''' user-placed rebar layers and prestress data. Its stiffness and size getters start from the gross
''' Width by Height rectangle and fold in the steel profiles, scaled by the ratio of steel E to
''' concrete E where the method uses a transformed value. ParametrizationConcreteSection copies the
''' fields into a SectionModule.ConcreteSection; the constructor, cloneMe and ReadFromXML all call
''' it, so that object stays current after each of them. ParametrizationConcreteDetailedSection
''' builds the two SectionState analyses from that object and must run before GetChecks or
''' GetChecksYY. The rest handles the XML round trip, unit changes and the 2D and 3D drawing, which
''' emits vertex and index arrays for one rectangular ring.
''' </summary>
Friend Class ConcreteSectionModel
    Inherits HelixPile.ParentSection


    Public SectionType As Integer = 1
    Public Width As Single
    Public Height As Single
    Public CoverHeight As Single
    Public CoverWidth As Single
    ''' <summary>
    ''' Clear cover. ParametrizationConcreteSection writes it as Cclear on both the top and bottom
    ''' rebar groups, alongside ClearanceType.
    ''' </summary>
    Public hcClear As Single
    Public ClearanceType As Integer
    Public Flange As Single
    Public WebThickness As Single
    ''' <summary>
    ''' Bar counts are held as Single and passed on as the groups' Position2 values.
    ''' </summary>
    Public NlongTop As Single
    Public NlongBottom As Single
    Public TopRebarName As String
    Public BottomRebarName As String
    Public NlongLeft As Single
    Public NlongRight As Single
    Public DlongTop As Single
    Public DlongBottom As Single
    Public DlongRight As Single
    Public DlongLeft As Single
    ''' <summary>
    ''' Stirrup area. ParametrizationConcreteSection derives the stirrup diameter from it as
    ''' sqrt(4·Atrans/π), so only the area needs to be kept.
    ''' </summary>
    Public Atrans As Single
    Public Strans As Single
    ''' <summary>
    ''' Set by the constructor, WizardInput and ParametrizationFromConcreteSection, and copied by
    ''' cloneMe. It reaches the analysis only as ShearRebar.Name.
    ''' </summary>
    Private StirrupRebarName As String
    Public Nstirrups As Integer
    ''' <summary>
    ''' Cache fields. getI and getIz both overwrite EquivalentInertia, and getA and getAbearing both
    ''' overwrite EquivalentArea, so each holds whatever the last of those calls computed.
    ''' </summary>
    Public EquivalentInertia As Single
    Public EquivalentArea As Single


    Public ConcreteId As Integer
    Public SteelRebarId As Integer

    ''' <summary>
    ''' Rebuilt as a new object on every ParametrizationConcreteSection call. DetailedSection keeps
    ''' the object it was built from until ParametrizationConcreteDetailedSection runs again.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend DetailedSection As SectionAnalysis.SectionState
    ''' <summary>
    ''' Y-Y copies for bending about the other axis, created only by
    ''' ParametrizationConcreteDetailedSection.
    ''' </summary>
    Friend ConcreteSectionYY As SectionModule.ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    Public hasUserDefinedReinforcement As Boolean
    ''' <summary>
    ''' Read only while hasUserDefinedReinforcement is True; the list is always created, so it is
    ''' never Nothing.
    ''' </summary>
    Public UserRebars As List(Of SectionModule.ReinforcementLayer) = New List(Of SectionModule.ReinforcementLayer)
    Public hasSteelBeams As Boolean
    ''' <summary>
    ''' Only used by the property getters, the XML and the copies while hasSteelBeams is True.
    ''' </summary>
    Public PositionedBeams As List(Of SectionModule.PositionedSteelBeam) = New List(Of SectionModule.PositionedSteelBeam)
    Public ConcreteGraphics As New HelixPile.GraphicsConcreteRec
    Public SideGraphics As New HelixPile.GraphicsConcreteRecSide
    Public Prestress As New SectionModule.PrestressParameters
    ''' <summary>
    ''' Array sizes for one ring: 12 vertex floats (4 corners × 3 coordinates), 4 face indices, 16
    ''' side indices and 8 wire indices each for face and sides.
    ''' </summary>
    Public numVertex As Integer = 12
    Public numIndices As Integer = 4
    Public numSideNdices As Integer = 16
    Public numWireIndices As Integer = 8
    Public numWireSideIndices As Integer = 8


    ''' <summary>
    ''' Fills defaults from CountryLookup.Rebars entries 3 (longitudinal) and 0 (stirrup), so that
    ''' table needs at least four entries. It ends by building SectionConcreteSection, so a new
    ''' instance never has that field as Nothing.
    ''' </summary>
    Public Sub New(pileName) ' pileName is the pile name
        Name = pileName
        ConcreteId = 1
        SteelRebarId = 1
        Width = 0.79
        Height = 0.26
        CoverHeight = 0
        CoverWidth = 0
        Flange = 0.36
        WebThickness = 0.36
        NlongTop = 4
        NlongBottom = 4
        NlongLeft = 0.2
        NlongRight = 0.2
        DlongTop = CSng(CountryLookup.Rebars(3).Diameter)
        DlongBottom = CSng(CountryLookup.Rebars(3).Diameter)
        DlongRight = 0.2
        DlongLeft = 0.2
        TopRebarName = CountryLookup.Rebars(3).Name
        BottomRebarName = CountryLookup.Rebars(3).Name
        StirrupRebarName = CountryLookup.Rebars(0).Name
        Atrans = CSng(CountryLookup.Rebars(0).SteelArea)
        Strans = 0.36
        Nstirrups = 1
        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' Clamps the two material indexes down to the last valid entry of the project's material
    ''' arrays; indexes below zero are left as they are.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()

        SteelRebarId = Math.Min(SteelRebarId, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, CountryLookup.Project3D.Concrete.GetUpperBound(0))
    End Function

    Public Overrides Function getE()
        getE = CountryLookup.Concrete(ConcreteId).E
    End Function


    ''' <summary>
    ''' Gross inertia b·h³/12 plus, for every beam (interior ones included), (E/Ec) times the
    ''' profile inertia rotated by its angle plus the parallel-axis term A·CentroidY². Rotation is
    ''' converted from degrees to radians; at 0° the bracket gives Ixx, and at 90° cos(180°) = −1
    ''' gives Iyy. Example: 0.79 × 0.26³ / 12 ≈ 0.001157 with no beams. The parameters are not used.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal t As Single = 1, Optional ByVal d1 As Integer = 0, Optional ByVal d2 As Boolean = False)

        EquivalentInertia = Width * Height ^ 3 / 12
        If Me.hasSteelBeams Then
            Dim Ixx As Single, Iyy As Single, AA As Single, Rotation As Single
            Dim Ec = CSng(CountryLookup.Concrete(ConcreteId).E)
            For i = 1 To PositionedBeams.Count
                Dim E = CSng(PositionedBeams(i - 1).SteelSection.E)
                Ixx = CSng(PositionedBeams(i - 1).SteelSection.Ixx)
                Iyy = CSng(PositionedBeams(i - 1).SteelSection.Iyy)
                Rotation = CSng(PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2)
                AA = CSng(PositionedBeams(i - 1).SteelSection.A)
                EquivalentInertia = CSng(EquivalentInertia + E / Ec * ((Ixx + Iyy) / 2 + (Ixx - Iyy) / 2 * Math.Cos(2 * Rotation) + AA * PositionedBeams(i - 1).CentroidY ^ 2))
            Next
        End If
        getI = EquivalentInertia

    End Function
    ''' <summary>
    ''' The same as getI about the other axis: the width is cubed, and π/2 is added to each
    ''' profile's rotation, so an unrotated profile contributes Iyy instead of Ixx. The
    ''' parallel-axis term is A·CentroidY², as in getI. The result is written to the same
    ''' EquivalentInertia field.
    ''' </summary>
    Public Function getIz(Optional ByVal t As Single = 1, Optional ByVal d1 As Integer = 0, Optional ByVal d2 As Boolean = False)
        EquivalentInertia = Width ^ 3 * Height / 12
        If Me.hasSteelBeams Then
            Dim Ixx As Single, Iyy As Single, AA As Single, Rotation As Single
            Dim Ec = CSng(CountryLookup.Concrete(ConcreteId).E)
            For i = 1 To PositionedBeams.Count
                Dim E = CSng(PositionedBeams(i - 1).SteelSection.E)
                Ixx = CSng(PositionedBeams(i - 1).SteelSection.Ixx)
                Iyy = CSng(PositionedBeams(i - 1).SteelSection.Iyy)
                Rotation = CSng(Math.PI / 2 + PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2)
                AA = CSng(PositionedBeams(i - 1).SteelSection.A)
                EquivalentInertia = CSng(EquivalentInertia + E / Ec * ((Ixx + Iyy) / 2 + (Ixx - Iyy) / 2 * Math.Cos(2 * Rotation) + AA * PositionedBeams(i - 1).CentroidY ^ 2))
            Next
        End If
        getIz = EquivalentInertia

    End Function


    ''' <summary>
    ''' Always returns 0 for this section type.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef h = False, Optional ByRef c = 0, Optional ByRef s = 0)
        getOmega = 0
    End Function


    ''' <summary>
    ''' Transformed area: the gross rectangle plus each exterior profile's area times E/Ec. Interior
    ''' profiles are skipped. Example: 0.79 × 0.26 = 0.2054; one exterior profile with A = 0.01 and
    ''' E/Ec = 7 gives 0.2754.
    ''' </summary>
    Public Overrides Function getA(Optional a As Boolean = False, Optional b As Single = 1, Optional c As Integer = 0, Optional d As Boolean = False)
        EquivalentArea = Width * Height

        If hasSteelBeams Then
            Dim Ec = CSng(CountryLookup.Concrete(ConcreteId).E)
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = False Then
                    Dim E = CSng(PositionedBeams(i - 1).SteelSection.E)
                    EquivalentArea = CSng(EquivalentArea + E / Ec * PositionedBeams(i - 1).SteelSection.A)
                End If
            Next
        End If

        getA = EquivalentArea
    End Function
    ''' <summary>
    ''' Weight per length from the concrete unit weight g times the gross area, plus Steel(0).g
    ''' times the area of every profile, interior included. The sum is divided by the product of the
    ''' first design section's Water.Height and ProjectInfo.v; as Double arithmetic, a zero product
    ''' yields Infinity or NaN rather than an exception.
    ''' </summary>
    Public Function getMass()
        Dim mss As Double = Width * Height * CountryLookup.Concrete(ConcreteId).g

        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                mss += CountryLookup.Steel(0).g * PositionedBeams(i - 1).SteelSection.A
            Next
        End If
        getMass = mss / (CountryLookup.Project3D.DesignSections(0).Water.Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
    End Function

    ''' <summary>
    ''' Like getA, but exterior profile areas are added unscaled, with no modular ratio applied.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal a As Boolean = False, Optional ByVal b As Single = 1.0#, Optional ByVal c As Integer = 0, Optional ByVal d As Boolean = False)
        EquivalentArea = Width * Height

        If hasSteelBeams Then
            Dim Ec = CSng(CountryLookup.Concrete(ConcreteId).E)
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = False Then
                    EquivalentArea = CSng(EquivalentArea + PositionedBeams(i - 1).SteelSection.A)
                End If
            Next
        End If

        getAbearing = EquivalentArea
    End Function


    ''' <summary>
    ''' Always returns 0 for this section type.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional ByVal a As Boolean = False)
        getAbearingSoil = 0
    End Function


    ''' <summary>
    ''' Packs area, modulus, both inertias, mass and both widths, each multiplied by its factor,
    ''' into a new ElasticSection. Because getIz runs after getI, EquivalentInertia is left holding
    ''' the Iz value.
    ''' </summary>
    Public Overrides Function getElasticSection(sectionTag, sectionFactor, sizeFactor, modulusFactor, inertiaFactor, Optional ByVal aa = False, Optional ByRef h = 0, Optional ByRef gg = 1)
        Dim Se As New HelixPile.ElasticSection
        Se.inputElastic(sectionTag, sectionFactor * getA(False, 0, 0, False), modulusFactor * getE(), inertiaFactor * getI(0, 0, False), inertiaFactor * getIz(0, 0, False), sectionFactor * getMass(), sizeFactor * getD(0, 0, False), sizeFactor * getDside(0, 0, False))
        Return Se
    End Function


    ''' <summary>
    ''' Returns the transformed area; h is ignored.
    ''' </summary>
    Public Function getVolume(ByRef h)
        Return getA(False, 0, 0, False)
    End Function

    ''' <summary>
    ''' Starts from Width and takes the larger D of any exterior profile whose Type is not 0.
    ''' Example: Width 0.79 and a profile with D = 0.9 give 0.9.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal t As Single = 1, Optional ByVal b As Integer = 0, Optional ByVal c As Boolean = False)
        Dim Deq As Single = Width
        If Me.hasSteelBeams Then

            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = False Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then Deq = Math.Max(Deq, PositionedBeams(i - 1).SteelSection.D)
                End If
            Next
        End If

        getD = Deq
    End Function


    ''' <summary>
    ''' Same rule as getD, starting from Height.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal t As Single = 1, Optional ByVal b As Integer = 0, Optional ByVal c As Boolean = False)
        Dim _Dside As Single = Height
        If Me.hasSteelBeams Then

            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = False Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then _Dside = Math.Max(_Dside, PositionedBeams(i - 1).SteelSection.D)
                End If
            Next
        End If
        getDside = _Dside
    End Function


    ''' <summary>
    ''' Starts from the rectangle perimeter, e.g. 2·0.79 + 2·0.26 = 2.1, and keeps the larger value
    ''' if an exterior non-zero-Type profile has a bigger perimeter.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional ByVal t As Single = 1, Optional ByVal b As Integer = 0, Optional ByVal c As Boolean = False)
        Dim perimeter As Single = 2 * Width + 2 * Height
        If Me.hasSteelBeams Then

            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = False Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then perimeter = Math.Max(perimeter, SteelBeamHelpers.steelBeamPerimeter(PositionedBeams(i - 1).SteelSection))
                End If
            Next
        End If
        getPerimeter = (perimeter)
    End Function

    ''' <summary>
    ''' Returns 0 as soon as any exterior profile is found, and 1 otherwise, including when beams
    ''' are enabled but the list is empty.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If Me.hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = False Then Return 0
            Next
            Return 1
        Else
            Return 1
        End If

    End Function


    ''' <summary>
    ''' Copies the fields and deep-copies the rebar layers and profiles through the copy helpers,
    ''' then rebuilds the clone's SectionConcreteSection. The constructor call applies defaults
    ''' first, so Flange and WebThickness keep the default values. The detailed sections are not
    ''' copied; ParametrizationConcreteDetailedSection has to run on the clone before any checks.
    ''' </summary>
    Public Overridable Function cloneMe()
        Dim ClonedPile As New ConcreteSectionModel(Name)
        ClonedPile.SectionType = SectionType
        ClonedPile.Width = Me.Width
        ClonedPile.CoverWidth = Me.CoverWidth
        ClonedPile.Height = Me.Height
        ClonedPile.CoverHeight = Me.CoverHeight
        ClonedPile.hcClear = Me.hcClear
        ClonedPile.ClearanceType = Me.ClearanceType
        ClonedPile.NlongTop = Me.NlongTop
        ClonedPile.NlongBottom = Me.NlongBottom
        ClonedPile.NlongRight = Me.NlongRight
        ClonedPile.NlongLeft = Me.NlongLeft
        ClonedPile.DlongTop = Me.DlongTop
        ClonedPile.DlongBottom = Me.DlongBottom
        ClonedPile.DlongRight = Me.DlongRight
        ClonedPile.DlongLeft = Me.DlongLeft
        ClonedPile.Atrans = Me.Atrans
        ClonedPile.Strans = Me.Strans
        ClonedPile.Nstirrups = Me.Nstirrups
        ClonedPile.EquivalentInertia = Me.EquivalentInertia
        ClonedPile.EquivalentArea = Me.EquivalentArea
        ClonedPile.ConcreteId = Me.ConcreteId
        ClonedPile.SteelRebarId = Me.SteelRebarId
        ClonedPile.TopRebarName = Me.TopRebarName
        ClonedPile.BottomRebarName = Me.BottomRebarName
        ClonedPile.StirrupRebarName = Me.StirrupRebarName
        ClonedPile.hasUserDefinedReinforcement = Me.hasUserDefinedReinforcement
        If Me.hasUserDefinedReinforcement Then
            For i = 1 To Me.UserRebars.Count
                ClonedPile.UserRebars.Add(SectionModule.copyReinforcmentLayer(Me.UserRebars(i - 1)))

            Next
        End If
        ClonedPile.hasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                ClonedPile.PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))
            Next
        End If
        ' Runs before ParametrizationConcreteSection so the rebuilt section copies the clone's
        ' prestress data onward.
        Prestress.Copy(ClonedPile.Prestress)
        ClonedPile.ParametrizationConcreteSection()
        cloneMe = ClonedPile


    End Function


    ''' <summary>
    ''' The graphics object is defined, fed the geometry and reinforcement, and only then rendered;
    ''' rendering needs the data from inputDrawdata.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef x As PictureBox, ByRef y As Graphics, Optional b As Single = 1, Optional t As Integer = 0, Optional mm As Boolean = False)
        ConcreteGraphics.define(x, x.BackColor, False, 0)

        ConcreteGraphics.inputDrawdata(Width, Height, CoverWidth, CoverHeight, Me.DlongTop, Me.DlongBottom, Me.DlongLeft, Me.DlongRight, Me.NlongTop, Me.NlongBottom, Me.NlongLeft, Me.NlongRight, Me.Nstirrups, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, Me.UserRebars, Me.Prestress)

        ConcreteGraphics.rendering(y)

    End Sub


    ''' <summary>
    ''' Only the height goes through the GeneralInfo().x scale. The other values are passed on in
    ''' the order b, c, h, d, e, g, not in parameter order.
    ''' </summary>
    Public Overrides Sub DrawSide(ByRef x As PictureBox, ByRef y As Graphics, ByRef BMP As BufferedGraphics, ByVal b As Single, ByVal c As Single, ByVal d As Single, ByVal e As Single, ByVal g As Single, ByVal h As Single, Optional mm As Boolean = False, Optional t As Integer = 0)


        Me.SideGraphics.define(x, x.BackColor, True, BMP)

        Me.SideGraphics.inputDrawdata(Height * CountryLookup.GeneralInfo().x, b, c, h, d, e, g)
        SideGraphics.Draw()
    End Sub

    ''' <summary>
    ''' Writes one element whose child names match the cases in ReadFromXML. Rebar layers and
    ''' profiles are written only when their flags are True, and prestress goes in an
    ''' "AluminiumParameters" child that ReadFromXML hands to Prestress.ReadXML.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
        x.WriteStartElement("ElasticSe_AluminiumSections")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("SectionType", SectionType)
        x.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Me.Name)
        x.WriteElementString("W", Width)
        x.WriteElementString("hcW", CoverWidth)
        x.WriteElementString("H", Height)

        x.WriteElementString("hcH", CoverHeight)
        x.WriteElementString("ClearanceType", ClearanceType)
        x.WriteElementString("hcClear", hcClear)
        x.WriteElementString("NlongTop", NlongTop)
        x.WriteElementString("NlongBottom", NlongBottom)
        x.WriteElementString("NlongLeft", NlongLeft)
        x.WriteElementString("NlongRight", NlongRight)
        x.WriteElementString("DlongTop", DlongTop)
        x.WriteElementString("DlongBottom", DlongBottom)
        x.WriteElementString("DlongLeft", DlongLeft)
        x.WriteElementString("DlongRight", DlongRight)
        x.WriteElementString("Nstirrups", Nstirrups)
        x.WriteElementString("Atrans", Atrans)
        x.WriteElementString("Strans", Strans)
        x.WriteElementString("Ieq", EquivalentInertia)
        x.WriteElementString("Aeq", EquivalentArea)
        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("SteelRebarId", SteelRebarId)
        x.WriteElementString("hasUserDefinedReinforcement", hasUserDefinedReinforcement)
        If hasUserDefinedReinforcement Then
            For i = 1 To UserRebars.Count
                SteelBeamHelpers.WriteReinforcementLayerXML(x, ID, UserRebars(i - 1))
            Next
        End If
        x.WriteElementString("hasSteelBeams", hasSteelBeams)
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                SteelBeamHelpers.WritePositionedSteelBeamXML(PositionedBeams(i - 1), x, ID)
            Next
        End If
        Prestress.WriteXML(x, "AluminiumParameters")
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Matches child elements by LocalName in any order and ignores unknown names. CSng and CInt
    ''' convert with the current culture and throw on non-numeric text. Rebar layers and profiles
    ''' are appended without clearing first, so this is meant for a fresh instance; reading twice
    ''' would duplicate them.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        Dim Node As Xml.XmlNode
        For Each Node In xL.ChildNodes
            Select Case Node.LocalName


                Case "Name"
                    Me.Name = Node.InnerText
                Case "H"
                    Me.Height = CSng(Node.InnerText)
                Case "hcH"
                    Me.CoverHeight = CSng(Node.InnerText)

                Case "W"
                    Me.Width = CSng(Node.InnerText)
                Case "hcW"
                    Me.CoverWidth = CSng(Node.InnerText)

                Case "ClearanceType"
                    ' Relies on implicit string-to-Integer conversion, so non-numeric text throws
                    ' here as well.
                    Me.ClearanceType = (Node.InnerText)
                Case "hcClear"
                    Me.hcClear = CSng(Node.InnerText)
                Case "NlongTop"
                    Me.NlongTop = CSng(Node.InnerText)
                Case "NlongBottom"
                    Me.NlongBottom = CSng(Node.InnerText)
                Case "NlongLeft"
                    Me.NlongLeft = CSng(Node.InnerText)
                Case "NlongRight"
                    Me.NlongRight = CSng(Node.InnerText)
                Case "DlongTop"
                    Me.DlongTop = CSng(Node.InnerText)
                Case "DlongBottom"
                    Me.DlongBottom = CSng(Node.InnerText)
                Case "DlongLeft"
                    Me.DlongLeft = CSng(Node.InnerText)
                Case "DlongRight"
                    Me.DlongRight = CSng(Node.InnerText)
                Case "Nstirrups"
                    Me.Nstirrups = CInt(Node.InnerText)
                Case "Atrans"
                    Me.Atrans = CSng(Node.InnerText)
                Case "Strans"
                    Me.Strans = CSng(Node.InnerText)
                Case "Ieq"
                    Me.EquivalentInertia = CSng(Node.InnerText)
                Case "Aeq"
                    Me.EquivalentArea = CSng(Node.InnerText)
                Case "ConcreteId"
                    Me.ConcreteId = CInt(Node.InnerText)
                Case "SteelRebarId"
                    Me.SteelRebarId = CInt(Node.InnerText)
                Case "hasSteelBeams"
                    Me.hasSteelBeams = CBool(Node.InnerText)
                Case "PositionedSteelBeam"
                    ' The new empty profile is added first, and the helper then fills the last
                    ' list item in place.
                    PositionedBeams.Add(New SectionModule.PositionedSteelBeam)
                    SteelBeamHelpers.ReadPositionedSteelBeamXML(PositionedBeams(PositionedBeams.Count - 1), Node)

                Case "hasUserDefinedReinforcement"
                    Me.hasUserDefinedReinforcement = CBool(Node.InnerText)
                Case "ReinforcementLayer"
                    UserRebars.Add(New SectionModule.ReinforcementLayer)
                    SteelBeamHelpers.ReadReinforcementLayerXML(Node, UserRebars(UserRebars.Count - 1))
                Case "AluminiumParameters"
                    Prestress.ReadXML(Node.ChildNodes)

            End Select
        Next Node
        ' Rebuilds SectionConcreteSection from the loaded fields; a stale DetailedSection still
        ' needs ParametrizationConcreteDetailedSection.
        ParametrizationConcreteSection()
    End Sub
    ''' <summary>
    ''' Maps the fields onto a new ConcreteSection, giving one top and one bottom rebar group.
    ''' FlangeWidth and WebThickness both take Width, which describes a plain rectangle. Both groups
    ''' take CoverHeight as CentreCoord. The user layers and profiles are deep-copied, so later
    ''' edits to this instance's lists do not reach the section until this runs again.
    ''' </summary>
    Public Sub ParametrizationConcreteSection()
        SectionConcreteSection = New SectionModule.ConcreteSection(1)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = 0
        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.RebarMatIndex = SteelRebarId
        SectionConcreteSection.Height = Height
        SectionConcreteSection.FlangeWidth = Width
        SectionConcreteSection.WebThickness = Width
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RStop(0).Bar.Diameter = Me.DlongTop
        SectionConcreteSection.RStop(0).Bar.Name = Me.TopRebarName
        ' Bar area from diameter, e.g. d = 0.016 gives 0.016² · π / 4 ≈ 2.01e-4.
        SectionConcreteSection.RStop(0).Bar.SteelArea = DlongTop ^ 2 * Math.PI / 4
        SectionConcreteSection.RStop(0).Position2 = Me.NlongTop
        SectionConcreteSection.RStop(0).CentreCoord = Me.CoverHeight


        ReDim SectionConcreteSection.RSbot(0)
        SectionConcreteSection.RSbot(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RSbot(0).Bar.Diameter = Me.DlongBottom
        SectionConcreteSection.RSbot(0).Bar.Name = Me.BottomRebarName
        SectionConcreteSection.RSbot(0).Bar.SteelArea = DlongBottom ^ 2 * Math.PI / 4
        SectionConcreteSection.RSbot(0).Position2 = Me.NlongBottom
        SectionConcreteSection.RSbot(0).CentreCoord = Me.CoverHeight
        SectionConcreteSection.RSbot(0).Cclear = Me.hcClear
        SectionConcreteSection.RStop(0).Cclear = Me.hcClear
        SectionConcreteSection.ClearanceType = Me.ClearanceType
        SectionConcreteSection.ShearRebar.SteelArea = Me.Atrans
        SectionConcreteSection.ShearRebar.Name = Me.StirrupRebarName
        ' Inverse of the area formula: Atrans = 2.01e-4 gives a diameter of about 0.016.
        SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(4 * Me.Atrans / Math.PI)

        SectionConcreteSection.N_stirrup_legs = Me.Nstirrups
        SectionConcreteSection.UseUserRebars = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            SectionConcreteSection.UserRebars.Clear()
            For i = 1 To UserRebars.Count
                SectionConcreteSection.UserRebars.Add(SectionModule.copyReinforcmentLayer(UserRebars(i - 1)))

            Next
        End If
        SectionConcreteSection.HasSteelBeams = Me.hasSteelBeams
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                SectionConcreteSection.SteelBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeams(i - 1)))

            Next
        End If


        Prestress.Copy(SectionConcreteSection.Prestress)


    End Sub
    ''' <summary>
    ''' Reverse of ParametrizationConcreteSection. It reads only element 0 of RStop and RSbot, so
    ''' both arrays must have at least one group. The diameters are first taken from Bar.Diameter
    ''' and then replaced from the steel area, so the area decides. Since the forward mapping writes
    ''' CoverHeight into both groups, a round trip leaves CoverWidth equal to CoverHeight. It does
    ''' not rebuild SectionConcreteSection.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef x As SectionModule.ConcreteSection)

        Me.Height = CSng(x.Height)
        Me.Width = CSng(x.FlangeWidth)
        Name = x.Name
        Me.DlongTop = CSng(x.RStop(0).Bar.Diameter)
        Me.TopRebarName = x.RStop(0).Bar.Name
        Me.DlongTop = CSng(Math.Sqrt(4 * x.RStop(0).Bar.SteelArea / Math.PI))
        Me.NlongTop = CSng(x.RStop(0).Position2)
        Me.CoverHeight = CSng(x.RStop(0).CentreCoord)
        Me.DlongBottom = CSng(x.RSbot(0).Bar.Diameter)
        Me.BottomRebarName = x.RSbot(0).Bar.Name
        Me.DlongBottom = CSng(Math.Sqrt(4 * x.RSbot(0).Bar.SteelArea / Math.PI))
        Me.NlongBottom = CSng(x.RSbot(0).Position2)
        Me.CoverWidth = CSng(x.RSbot(0).CentreCoord)
        Me.hcClear = CSng(x.RStop(0).Cclear)
        Me.ClearanceType = x.ClearanceType
        Me.Atrans = CSng(x.ShearRebar.SteelArea)
        StirrupRebarName = x.ShearRebar.Name
        Me.Nstirrups = CInt(x.N_stirrup_legs)
        Me.ConcreteId = x.ConcMatIndex
        Me.SteelRebarId = x.RebarMatIndex

        ' Both lists are cleared before copying, so repeated calls replace the contents, and
        ' Nothing lists on x are tolerated.
        UserRebars.Clear()
        Me.hasUserDefinedReinforcement = x.UseUserRebars
        If Me.hasUserDefinedReinforcement Then
            If x.UserRebars Is Nothing = False Then
                For i = 1 To x.UserRebars.Count
                    UserRebars.Add(SectionModule.copyReinforcmentLayer(x.UserRebars(i - 1)))

                Next
            End If
        End If
        PositionedBeams.Clear()
        Me.hasSteelBeams = x.HasSteelBeams
        If hasSteelBeams = True Then
            If x.SteelBeams Is Nothing = False Then
                For i = 1 To x.SteelBeams.Count
                    PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(x.SteelBeams(i - 1)))

                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets a square section with equal covers and the same bars top and bottom. It forces two
    ''' stirrup legs and removes steel profiles. The untyped arguments are converted implicitly. It
    ''' does not rebuild SectionConcreteSection; ParametrizationConcreteSection has to follow before
    ''' analysis.
    ''' </summary>
    Friend Sub WizardInput(sectionSize, cover, barDiameter, barCount, barName, concreteIndex, steelIndex)
        Me.Width = sectionSize
        Me.Height = sectionSize
        Me.CoverHeight = cover
        Me.CoverWidth = cover
        Me.DlongTop = barDiameter
        Me.DlongBottom = barDiameter
        Me.NlongTop = barCount
        Me.NlongBottom = barCount
        Me.TopRebarName = barName
        Me.BottomRebarName = barName
        Me.Atrans = CSng(CountryLookup.Rebars(0).SteelArea)
        StirrupRebarName = CountryLookup.Rebars(0).Name
        Me.ConcreteId = concreteIndex
        Me.SteelRebarId = steelIndex


        ' A count of exactly 1 replaces the grouped bars with one user layer holding a single bar
        ' at the origin; for example, a 0.025 bar gets area π·0.025²/4 ≈ 4.91e-4. Any other count
        ' turns user layers off but leaves the UserRebars list as it was.
        If barCount = 1 Then
            Me.hasUserDefinedReinforcement = True
            UserRebars.Clear()
            Dim traina As New SectionModule.ReinforcementLayer
            traina.X1 = 0
            traina.Y1 = 0
            traina.nBars = 1
            traina.Bar.Diameter = CDbl(barDiameter)
            traina.Bar.Name = CStr(barName)
            traina.Bar.SteelArea = Math.PI * barDiameter ^ 2 / 4
            UserRebars.Add(traina)
        Else
            Me.hasUserDefinedReinforcement = False
        End If
        Nstirrups = 2
        Me.hasSteelBeams = False
    End Sub


    ''' <summary>
    ''' Requires a built SectionConcreteSection; codeIndex selects an entry of
    ''' SlabDesign.MaterialCodes. For each axis the order is material strengths, then design
    ''' strengths, then SetFromConcreteSection, then GenerateEnvelope, because each step uses the
    ''' previous one's results. The X section is analysed at angle 0 and the Y-Y copy at π/2.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(codeIndex)
        DetailedSection = New SectionAnalysis.SectionState
        Dim Phi_rc As Double
        Phi_rc = CodeSettings.CodeSetting.Return_PHI_MAT(False, False)
        SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        SectionConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(CInt(codeIndex)))
        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0.0#, False, False, False, 0, False, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        DetailedSection.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, SectionConcreteSection, SlabDesign.MaterialCodes(CInt(codeIndex)), Phi_rc, CountryLookup.Project3D.GeneralInfo, False, False, 0.0#)

        ConcreteSectionYY = New SectionModule.ConcreteSection(1)
        ' The Y-Y analysis gets its own copy, so its strength setup and envelope do not change
        ' SectionConcreteSection.
        SectionConcreteSection.Copy(ConcreteSectionYY)
        ConcreteSectionYY.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        ConcreteSectionYY.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(CInt(codeIndex)))
        DetailedSectionYY = New SectionAnalysis.SectionState
        DetailedSectionYY.SetFromConcreteSection(ConcreteSectionYY, Math.PI / 2, False, False, False, 0, False, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        DetailedSectionYY.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, ConcreteSectionYY, SlabDesign.MaterialCodes(CInt(codeIndex)), Phi_rc, CountryLookup.Project3D.GeneralInfo, False, True, Math.PI / 2)

    End Sub

    ''' <summary>
    ''' Fills a one-element result array through DetailedSection. Calling it before
    ''' ParametrizationConcreteDetailedSection throws NullReferenceException because DetailedSection
    ''' is still Nothing.
    ''' </summary>
    Public Function GetChecks(ByVal Forces, ByVal multipler)
        Dim tempresults(0) As SlabDesign.ConcreteCheckResults


        DetailedSection.Calculate_CombinedSTRChecks(Forces, tempresults, multipler, False)
        Return tempresults
    End Function
    ''' <summary>
    ''' The same as GetChecks, run against the Y-Y analysis.
    ''' </summary>
    Public Function GetChecksYY(ByVal Forces, ByVal multipler)
        Dim tempresults(0) As SlabDesign.ConcreteCheckResults


        DetailedSectionYY.Calculate_CombinedSTRChecks(Forces, tempresults, multipler, False)
        Return tempresults
    End Function
    ''' <summary>
    ''' Refreshes the material strengths and then returns the live object rather than a copy, so
    ''' changes a caller makes to it affect this model.
    ''' </summary>
    Public Function getConcreteSection()
        SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        Return SectionConcreteSection

    End Function
    Public Function getDetailedSection()
        Return DetailedSection

    End Function
    Public Function getDetailedSectionYY()
        Return DetailedSectionYY

    End Function
    ''' <summary>
    ''' Converts the section object and pulls its values back into the fields. Fields that
    ''' ParametrizationFromConcreteSection does not map, such as Flange, WebThickness and the
    ''' left/right values, are not changed here.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(SectionConcreteSection)

    End Sub

    ''' <summary>
    ''' t picks the summary kind. t = 1 joins profile designations, each with a leading comma, so
    ''' profiles "A" and "B" give ",A,B". t = 3 lists Width and Height with the GeneralInfo().d unit
    ''' suffix. Any other t returns Nothing.
    ''' </summary>
    Public Function quickSummary(t As Integer)
        If t = 0 Then
            quickSummary = "AAA"
        ElseIf t = 1 Then
            ' Uses And rather than AndAlso, so Count is read even when hasSteelBeams is False;
            ' this works only because PositionedBeams is never Nothing.
            If Me.hasSteelBeams And Me.PositionedBeams.Count > 0 Then
                Dim tempstr = ""
                For i = 1 To PositionedBeams.Count
                    tempstr += "," + Me.PositionedBeams(i - 1).SteelSection.DES
                Next
                quickSummary = tempstr
            Else
                quickSummary = ""
            End If
        ElseIf t = 2 Then
            quickSummary = "circular"
        ElseIf t = 3 Then
            quickSummary = "Dorm1=" + CStr(Width) + CountryLookup.GeneralInfo().d + " and DormSq2=" + CStr(Height) + CountryLookup.GeneralInfo().d
        End If


    End Function

    ''' <summary>
    ''' Returns a 3×2 string array with row labels in column 0 and texts in column 1. The
    ''' reinforcement percentage is appended only when SectionConcreteSection exists and the value
    ''' is above 0, rounded to two decimals, e.g. 1.2345 gives "1.23 %".
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional fullDesCode As Boolean = False, Optional ByRef DdiagF As Single = 0, Optional ByRef ddiagD As Single = 0)
        Dim Description(2, 1) As String

        Description(0, 0) = "Rectangular section"
        If Me.hasSteelBeams And Me.PositionedBeams.Count > 0 Then
            Dim tempstr = ""
            For i = 1 To PositionedBeams.Count
                tempstr += ", " + Me.PositionedBeams(i - 1).SteelSection.DES
            Next
            Description(0, 1) = "Section contains Steel Profiles: " + tempstr
        Else
            Description(0, 1) = "Section does not contains Steel Profiles"

        End If
        Description(1, 0) = "Long bars of Compression Flange: n12, d="
        Description(1, 1) = "Long bars of Compression Flange: n12, d=" + CStr(Width) + CountryLookup.GeneralInfo().d + ", H=" + CStr(Height) + CountryLookup.GeneralInfo().d
        Description(2, 0) = "Main Longitudinal Bars:n20, d="
        If Me.hasUserDefinedReinforcement Then
            Description(2, 1) = "Main Longitudinal Bars:n20, d=" + CStr(NlongTop) + "φ" + Me.TopRebarName + " / d= " + CStr(NlongBottom) + "φ" + Me.BottomRebarName
        Else
            Description(2, 1) = "There is no User-Defined reinforcement layers"
        End If
        If SectionConcreteSection Is Nothing = False Then
            Dim rho = SectionConcreteSection.ReturnReinforcementPercent()
            If rho > 0 Then Description(2, 1) = Description(2, 1) + ", " + GeometryHelpers.ConfigTextSixteen + ": " + CStr(Math.Round(rho, 2)) + " %"
        End If


        Return Description
    End Function
    ''' <summary>
    ''' Bundles one ring's vertices, indices and colours. SectionVertices is called twice, so the
    ''' face and wire data get separate arrays. baseIndex offsets every index into a shared vertex
    ''' buffer, and side indices are built only when drawSides is True.
    ''' </summary>
    Public Function DrawSection3D(zX, yY, zZ, baseIndex, drawSides, alpha, beta, teta, extra, Optional colorMode = 0)
        Dim x As New HelixPile.SectionGraphicsStorage
        x.Sectionvertices = SectionVertices(zX, yY, zZ, alpha, beta, teta)
        x.Wirevertices = SectionVertices(zX, yY, zZ, alpha, beta, teta)
        x.Sectionindices = SectionIndices(baseIndex)
        x.Sectioncolors = SectionColors(colorMode)
        x.Wireindices = WireIndices(baseIndex)
        x.Wirecolors = WireColors()
        If drawSides Then
            x.SideIndices = SideIndices(baseIndex)
            x.WireSideIndices = WireSideIndices(baseIndex)

        End If
        x.renderingstyle = 0

        Return x

    End Function
    ''' <summary>
    ''' Builds four corners in the order (−,−), (+,−), (+,+), (−,+), with Height along X and Width
    ''' along Y scaled by GeneralInfo().x. Each corner is then rotated about (zX, yY, zZ). Example:
    ''' Height 0.26 at scale 1 and zX = 0 puts X at ±0.13.
    ''' </summary>
    Function SectionVertices(ByVal zX, ByVal yY, ByVal zZ, Optional ByVal alpha = 0, Optional ByVal beta = 0, Optional ByVal teta = 0)
        Dim ddiagF As Double = CDbl(Height) * CountryLookup.GeneralInfo().x

        Dim ddiagD As Double = CDbl(Width) * CountryLookup.GeneralInfo().x

        Dim vertx(11) As Single
        vertx(0) = CSng(zX - ddiagF / 2)
        vertx(1) = CSng(yY - ddiagD / 2)
        vertx(2) = zZ
        vertx(3) = CSng(zX + ddiagF / 2)
        vertx(4) = CSng(yY - ddiagD / 2)
        vertx(5) = zZ
        vertx(6) = CSng(zX + ddiagF / 2)
        vertx(7) = CSng(yY + ddiagD / 2)
        vertx(8) = zZ
        vertx(9) = CSng(zX - ddiagF / 2)
        vertx(10) = CSng(yY + ddiagD / 2)
        vertx(11) = zZ
        ' 12 floats / 3 = 4 corners; rotatePoint writes each rotated corner back into vertx.
        Dim totslength As Double = vertx.Count / 3
        Dim i As Double = 1
        While i <= totslength
            Me.rotatePoint(vertx(3 * (i - 1)), vertx(3 * (i - 1) + 1), vertx(3 * (i - 1) + 2), zX, yY, zZ, alpha, beta, teta)
            i += 1
        End While

        Return (vertx)

    End Function
    ''' <summary>
    ''' A single quad whose four indices are the ring's corners B to B+3, in vertex order.
    ''' </summary>
    Function SectionIndices(ByVal B)
        Dim Indxs(3) As Integer


        Indxs(1) = B + 1
        Indxs(0) = B

        Indxs(3) = B + 3
        Indxs(2) = B + 2

        Return (Indxs)
    End Function
    ''' <summary>
    ''' Three equal channels per corner give grey in mode 0: 0.4 + sin(iπ/4)·1.6/3 gives about
    ''' 0.777, 0.933, 0.777 and 0.4 for corners 1 to 4. Any other mode gives a red channel of about
    ''' 1.31 on each corner, with green and blue at 0.2.
    ''' </summary>
    Function SectionColors(colorMode)
        Dim Vrtcolor(11) As Single
        If colorMode = 0 Then
            Dim i As Integer = 1
            While i <= 4
                Vrtcolor(3 * i - 3) = CSng(0.4 + Math.Sin(i * Math.PI / 4) * 1.6 / 3)
                Vrtcolor(3 * i - 2) = CSng(0.4 + Math.Sin(i * Math.PI / 4) * 1.6 / 3)
                Vrtcolor(3 * i - 1) = CSng(0.4 + Math.Sin(i * Math.PI / 4) * 1.6 / 3)
                i += 1
            End While
        Else
            Dim i As Integer = 1
            While i <= 4
                Vrtcolor(3 * i - 3) = CSng(2 - Math.Cos(i * 2 * Math.PI / 90) * 0.69)
                Vrtcolor(3 * i - 2) = 0.2
                Vrtcolor(3 * i - 1) = 0.2
                i += 1
            End While
        End If


        Return Vrtcolor
    End Function



    ''' <summary>
    ''' Four quads join each edge of this ring (b to b+3) to the matching edge of the previous ring,
    ''' four vertices back; the last quad wraps from b+3 to b. b must be at least 4 so no index is
    ''' negative; for example, b = 4 gives the first quad 4, 5, 1, 0.
    ''' </summary>
    Function SideIndices(ByVal b)
        Dim vertzl As Integer = 4
        Dim Indxl(15) As Integer

        Indxl(0) = b
        Indxl(1) = b + 1
        Indxl(2) = b + 1 - vertzl
        Indxl(3) = b - vertzl
        Indxl(4) = b + 1
        Indxl(5) = b + 2
        Indxl(6) = b + 2 - vertzl
        Indxl(7) = b + 1 - vertzl
        Indxl(8) = b + 2
        Indxl(9) = b + 3
        Indxl(10) = b + 3 - vertzl
        Indxl(11) = b + 2 - vertzl
        Indxl(12) = b + 3
        Indxl(13) = b
        Indxl(14) = b - vertzl
        Indxl(15) = b + 3 - vertzl
        Return Indxl
    End Function

    ''' <summary>
    ''' Four line segments close the outline: B–B+1, B+1–B+2, B+2–B+3 and B+3–B.
    ''' </summary>
    Function WireIndices(ByVal B)
        Dim Indxs(7) As Integer


        Indxs(0) = B
        Indxs(1) = B + 1


        Indxs(2) = B + 1
        Indxs(3) = B + 2


        Indxs(4) = B + 2
        Indxs(5) = B + 3
        Indxs(6) = B + 3
        Indxs(7) = B

        Return (Indxs)
    End Function
    ''' <summary>
    ''' Gives every wire vertex the same dark grey of 0.2 on each channel.
    ''' </summary>
    Function WireColors()
        Dim Vrtcolor(11) As Single


        Dim i As Integer = 1
        While i <= 4
            Vrtcolor(3 * i - 3) = 0.2
            Vrtcolor(3 * i - 2) = 0.2
            Vrtcolor(3 * i - 1) = 0.2
            i += 1
        End While


        Return Vrtcolor
    End Function

    ''' <summary>
    ''' One line per corner to the same corner of the previous ring; for example, b = 8 gives 8–4,
    ''' 9–5, 10–6 and 11–7.
    ''' </summary>
    Function WireSideIndices(ByVal b)
        Dim vertzl As Integer = 4
        Dim Indxl(7) As Integer
        Indxl(0) = b
        Indxl(1) = b - vertzl
        Indxl(2) = b + 1
        Indxl(3) = b + 1 - vertzl
        Indxl(4) = b + 2
        Indxl(5) = b + 2 - vertzl

        Indxl(6) = b + 3
        Indxl(7) = b + 3 - vertzl

        Return Indxl
    End Function
    ''' <summary>
    ''' Moves the point so the pivot is at the origin, then rotates by teta about Z, alpha about X
    ''' and beta about Y, in that order, and moves it back. Each rotation is skipped when its angle
    ''' is 0, and the angles are in radians. Example: teta = π/2 turns the offset (1, 0) into (0,
    ''' 1).
    ''' </summary>
    Public Sub rotatePoint(ByRef x As Object, ByRef y As Object, ByRef z As Object, ByVal zX As Object, ByVal yY As Object, ByVal zZ As Object, ByVal alpha As Object, ByVal beta As Object, ByVal teta As Object)
        x -= zX
        y -= yY
        z -= zZ

        Dim x2 As Single, y2 As Single
        If teta <> 0 Then
            x2 = CSng(x * Math.Cos(teta) - y * Math.Sin(teta))
            y2 = CSng(x * Math.Sin(teta) + y * Math.Cos(teta))
            x = x2
            y = y2
        End If
        Dim z2 As Single
        If alpha <> 0 Then
            y2 = CSng(y * Math.Cos(alpha) - z * Math.Sin(alpha))
            z2 = CSng(y * Math.Sin(alpha) + z * Math.Cos(alpha))
            z = z2
            y = y2
        End If
        If beta <> 0 Then
            z2 = CSng(z * Math.Cos(beta) - x * Math.Sin(beta))
            x2 = CSng(z * Math.Sin(beta) + x * Math.Cos(beta))
            x = x2
            z = z2
        End If
        x += zX
        y += yY
        z += zZ
    End Sub
    Public Sub adjustNumVertexes()

    End Sub


End Class
