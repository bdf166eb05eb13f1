''' <summary>
''' Class that defines the behaviour of an element which its cross section represents a concentric pile
''' </summary>
''' <remarks></remarks>
Friend Class ReinforcedConcreteSection
    Inherits HelixPile.ParentSection

    ''' <summary>
    ''' Default section type code. cloneMe copies it and WriteToXML writes it as "SectionType".
    ''' ReadFromXML has no case for it, so a section loaded from XML keeps 8.
    ''' </summary>
    Public SectionType As Integer = 8
    ''' <summary>
    ''' Outer diameter in model units. The area, inertia, perimeter and mass formulas use it as
    ''' given. The 3D vertices and the fibre section multiply it by GeneralInfo().x first.
    ''' </summary>
    Public Diameter As Single
    ''' <summary>
    ''' Diameter of the central void. At zero, every annulus formula reduces to a solid disk, and
    ''' getAbearingSoil with honly returns 0.
    ''' </summary>
    Public InnerDiameter As Single
    ''' <summary>
    ''' Passed to the rebar groups as CentreCoord, and to the fibre section as the cover depth.
    ''' </summary>
    Public ConcreteCover As Single
    ''' <summary>
    ''' Stored in RStop(0).Cclear, next to ClearanceType on the concrete section. Both are read back
    ''' by ParametrizationFromConcreteSection.
    ''' </summary>
    Public hcClear As Single
    Public ClearanceType As Integer

    ''' <summary>
    ''' Number of longitudinal bars. It becomes Position2 of both rebar groups, and the bar count nl
    ''' of the fibre section.
    ''' </summary>
    Public Nlong As Single
    ''' <summary>
    ''' Area of one longitudinal bar. The bar diameter is always derived as sqrt(4·Along/π); for
    ''' example, Along = 3.1416 gives a diameter of 2.
    ''' </summary>
    Public Along As Single
    ''' <summary>
    ''' Passed to the 2D drawing twice, in two argument positions. It is serialized but not carried
    ''' through the concrete section.
    ''' </summary>
    Public Nbundle As Single
    ''' <summary>
    ''' Area of one transverse bar. ShearRebar gets this area and the diameter sqrt(4·Atrans/π).
    ''' </summary>
    Public Atrans As Single
    ''' <summary>
    ''' Transverse spacing. It is defaulted, cloned and serialized, but no calculation here reads
    ''' it.
    ''' </summary>
    Public Strans As Single
    ''' <summary>
    ''' Cache written by getI. WriteToXML stores whatever value the last call left, so call getI
    ''' before writing to save a current value.
    ''' </summary>
    Public EquivalentInertia As Single
    ''' <summary>
    ''' Cache shared by getA and getAbearing; whichever ran last determines the value WriteToXML
    ''' stores as "Aeq".
    ''' </summary>
    Public EquivalentArea As Single

    ''' <summary>
    ''' Index into the project concrete table. CheckMaterialIndexes clamps it to the table's upper
    ''' bound.
    ''' </summary>
    Public ConcreteId As Integer
    ''' <summary>
    ''' Index into the rebar steel table, clamped the same way as ConcreteId.
    ''' </summary>
    Public SteelRebarId As Integer

    ''' <summary>
    ''' Display names of the longitudinal and transverse bars, taken from CountryLookup.Rebars at
    ''' construction.
    ''' </summary>
    Public nameLong As String
    Public nameTrans As String

    ''' <summary>
    ''' Derived design section, rebuilt from the public fields by ParametrizationConcreteSection.
    ''' The constructor builds it, so it is set once the constructor returns. Edits to the fields
    ''' reach it only after ParametrizationConcreteSection runs again.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    ''' <summary>
    ''' Nothing until ParametrizationConcreteDetailedSection runs. GetChecks and getDetailedSection
    ''' depend on it.
    ''' </summary>
    Friend StrongAxisAnalysis As SectionAnalysis.SectionState
    ''' <summary>
    ''' Independent copy of SectionConcreteSection, made for the second analysis. Changing it does
    ''' not touch the first section.
    ''' </summary>
    Friend DetailedConcreteSection As SectionModule.ConcreteSection
    ''' <summary>
    ''' Weak-axis counterpart of StrongAxisAnalysis, filled in the same call. GetChecksYY reads it.
    ''' </summary>
    Friend WeakAxisAnalysis As SectionAnalysis.SectionState


    'for clarity of programming
    ''' <summary>
    ''' User Defined Reinforcement
    ''' </summary>
    ''' <remarks></remarks>
    Public hasUserDefinedReinforcement As Boolean

    ''' <summary>
    ''' Custom reinforcement layers. Copying, serialization and parametrization use them only while
    ''' hasUserDefinedReinforcement is True.
    ''' </summary>
    Public UserRebars As List(Of SectionModule.ReinforcementLayer) = New List(Of SectionModule.ReinforcementLayer)

    ''' <summary>
    ''' If true the concrete element has also steel beams.
    ''' </summary>
    ''' <remarks></remarks>
    Public hasSteelBeams As Boolean
    ''' <summary>
    ''' Steel profiles embedded in the section. Each item carries a SteelSection, an IsInterior flag
    ''' and a CentroidY offset used by getI.
    ''' </summary>
    Public PositionedBeams As New List(Of SectionModule.PositionedSteelBeam)


    ''' <summary>
    ''' 2D drawing helpers. DrawSection and DrawSide reconfigure them on each call.
    ''' </summary>
    Public GraphicsHollow As GraphicsConcreteCircularHollow = New GraphicsConcreteCircularHollow
    Public SideGraphics As GraphicsConcreteCircularHollowSide = New GraphicsConcreteCircularHollowSide

    ''' <summary>
    ''' Prestress settings, copied into SectionConcreteSection during parametrization and copied
    ''' back in the reverse direction.
    ''' </summary>
    Public Prestress As SectionModule.PrestressParameters = New SectionModule.PrestressParameters

    ''' <summary>
    ''' Buffer sizes read from BinaryResources. The geometry methods below read the same keys
    ''' directly instead of these fields, and numIndices and numWireIndices read the same key.
    ''' </summary>
    Public numVertex As Integer = BinaryResources.GetInt(169)
    Public numIndices As Integer = BinaryResources.GetInt(882)
    Public numSideNdices As Integer = BinaryResources.GetInt(1084)
    Public numWireIndices As Integer = BinaryResources.GetInt(882)
    Public numWireSideIndices As Integer = BinaryResources.GetInt(291)

    ''' <summary>
    ''' Builds a section with default geometry and rebar, taking the bar names and areas from
    ''' entries 3 and 1 of CountryLookup.Rebars. InnerDiameter keeps its default of 0, so the
    ''' default section is solid. The final ParametrizationConcreteSection call is what makes
    ''' SectionConcreteSection usable right after construction.
    ''' </summary>
    Public Sub New(ByVal a As Object)
        MyBase.New()
        Me.Name = a
        Me.ConcreteId = 0
        nameLong = CountryLookup.Rebars(3).Name
        nameTrans = CountryLookup.Rebars(1).Name

        Me.SteelRebarId = 0
        Me.Diameter = 3.8
        Me.ConcreteCover = 5
        Me.Nlong = 12
        Me.Along = CountryLookup.Rebars(3).SteelArea
        Me.Nbundle = 1
        Me.Atrans = CountryLookup.Rebars(1).SteelArea
        Me.Strans = 50
        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' Only lowers an index that exceeds the last table slot. For example, ConcreteId 7 with five
    ''' concretes (upper bound 4) becomes 4; a negative index is left unchanged. The function
    ''' returns nothing.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        Me.SteelRebarId = System.Math.Min(SteelRebarId, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
        Me.ConcreteId = System.Math.Min(ConcreteId, CountryLookup.Project3D.Concrete.GetUpperBound(0))
    End Function

    ''' <summary>
    ''' Elastic modulus of the selected concrete, read from the project table.
    ''' </summary>
    Public Overrides Function getE()
        Return CountryLookup.Project3D.Concrete(ConcreteId).E

    End Function

    ''' <summary>
    ''' The optional arguments are ignored. The result is the annulus inertia π(D⁴−D0⁴)/64; for D =
    ''' 4 and D0 = 2 that is π·240/64 ≈ 11.78. When beams are present, each one is added transformed
    ''' to concrete by the modulus ratio Es/Ec. Interior beams are included here, unlike in getA.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal a As Single = 1,
                                   Optional ByVal b As Integer = 0,
                                   Optional ByVal c As Boolean = False)

        ' Now we clculate Ieq
        Me.EquivalentInertia = Math.PI * Me.Diameter ^ 4 / 64 - Math.PI * Me.InnerDiameter ^ 4 / 64
        If Me.hasSteelBeams Then            'we modify the calculation if we have Steel beams
            Dim Es As Single
            Dim Ec As Single
            Dim IsEs As Single
            Dim IsLocal As Single
            Dim ThetaS As Single
            Dim As2 As Single
            Ec = CountryLookup.Concrete(Me.ConcreteId).E
            For i = 1 To Me.PositionedBeams.Count
                Es = Me.PositionedBeams(i - 1).SteelSection.E

                IsEs = Me.PositionedBeams(i - 1).SteelSection.Ixx
                IsLocal = Me.PositionedBeams(i - 1).SteelSection.Iyy
                ' Rotation is stored in degrees and converted to radians here. For example, 90
                ' gives θ = π/2.
                ThetaS = Me.PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2
                As2 = Me.PositionedBeams(i - 1).SteelSection.A
                ' Mohr rotation of the beam's second moment, (Ixx+Iyy)/2 + (Ixx−Iyy)/2·cos2θ, plus
                ' the parallel-axis term A·y². At θ = 90° the cosine term is −1, which leaves Iyy.
                EquivalentInertia = EquivalentInertia + Es / Ec * ((IsEs + IsLocal) / 2 + (IsEs - IsLocal) / 2 * Math.Cos(2 * ThetaS) + As2 * Me.PositionedBeams(i - 1).CentroidY ^ 2)

            Next
        End If
        Return EquivalentInertia
    End Function


    ''' <summary>
    ''' Net annulus area π(D²−D0²)/4 plus Es/Ec times the area of each exterior beam; for D = 4 and
    ''' D0 = 2 the annulus is 3π ≈ 9.42. Interior beams are skipped. honly and the other optional
    ''' arguments have no effect, so getVolume's True changes nothing.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal honly As Boolean = False,
                                       Optional ByVal a As Single = 1,
                                       Optional ByVal b As Integer = 0,
                                       Optional ByVal c As Boolean = False)
        Me.EquivalentArea = Math.PI * Me.Diameter ^ 2 / 4 - Math.PI * Me.InnerDiameter ^ 2 / 4
        If Me.hasSteelBeams Then
            Dim Es As Single
            Dim Ec As Single
            Ec = CountryLookup.Concrete(Me.ConcreteId).E
            For i = 1 To Me.PositionedBeams.Count
                If Not Me.PositionedBeams(i - 1).IsInterior Then
                    Es = Me.PositionedBeams(i - 1).SteelSection.E
                    EquivalentArea = EquivalentArea + Es / Ec * Me.PositionedBeams(i - 1).SteelSection.A
                End If

            Next
        End If
        Return EquivalentArea
    End Function
    ''' <summary>
    ''' Net annulus area by default. With honly, the full disk π·D²/4 is used, ignoring the void.
    ''' The result overwrites the EquivalentArea cache that getA also uses.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal honly As Boolean = False,
                                       Optional ByVal a As Single = 1,
                                       Optional ByVal b As Integer = 0,
                                       Optional ByVal c As Boolean = False)
        Me.EquivalentArea = Math.PI * Me.Diameter ^ 2 / 4 - Math.PI * Me.InnerDiameter ^ 2 / 4

        If honly Then EquivalentArea = Math.PI * Me.Diameter ^ 2 / 4

        Return EquivalentArea
    End Function
    ''' <summary>
    ''' With honly, returns the area of the central void π·D0²/4, the part of the base bearing on
    ''' soil. Otherwise it returns 0.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional ByVal honly As Boolean = False)


        If honly Then Return Math.PI * Me.InnerDiameter ^ 2 / 4

        Return 0
    End Function

    ''' <summary>
    ''' The same getI value goes into both bending slots and the same getD value into both shear
    ''' slots, because the circular section is treated as symmetric. Each input is scaled by its
    ''' factor. The void-related optional arguments are not used.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal Es As Object, ByVal ua As Object, ByVal Kas As Object, ByVal Ec As Object, ByVal uc As Object, Optional ByVal IgnoreVoids As Object = False, Optional ByRef voidsOnly As Object = 0, Optional ByRef voidsFactor As Object = 1) As Object
        Dim res As ElasticSection = New ElasticSection
        res.inputElastic(Es, ua * Me.getA(), Ec * Me.getE(), uc * Me.getI(), uc * Me.getI(), ua * Me.getMass(), Kas * Me.getD(), Kas * Me.getD())
        Return res
    End Function


    ''' <summary>
    ''' Returns 0 as soon as an exterior beam is found, which means steel forms part of the outer
    ''' surface. It returns 1 when there are no beams, when the list is empty or when every beam is
    ''' interior.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Not Me.PositionedBeams(i - 1).IsInterior Then
                    Return 0
                End If
            Next
            Return 1
        End If


        Return 1
    End Function

    ''' <summary>
    ''' Outer size: the concrete diameter, or a larger D from any exterior beam whose Type is not 0.
    ''' The Type-0 profiles, drawn as I-beams in GenerateSection, never enlarge it.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal a As Single = 1,
                                   Optional ByVal b As Integer = 0,
                                   Optional ByVal c As Boolean = False)

        Dim r As Single = Me.Diameter
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Not Me.PositionedBeams(i - 1).IsInterior Then
                    If Me.PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        r = System.Math.Max(r, Me.PositionedBeams(i - 1).SteelSection.D)
                    End If
                End If
            Next
        End If


        Return r
    End Function
    ''' <summary>
    ''' Returns getA(True), which is the equivalent area and not a volume. nl is not used.
    ''' </summary>
    Public Function getVolume(ByRef nl As Object) As Object
        Return Me.getA(True)
    End Function
    ''' <summary>
    ''' Uses exactly the same rule as getD.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal a As Single = 1,
                                   Optional ByVal b As Integer = 0,
                                   Optional ByVal c As Boolean = False)

        Dim r As Single = Me.Diameter
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Not Me.PositionedBeams(i - 1).IsInterior Then
                    If Me.PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        r = System.Math.Max(r, Me.PositionedBeams(i - 1).SteelSection.D)
                    End If
                End If
            Next
        End If


        Return r
    End Function
    ''' <summary>
    ''' Circumference π·D, replaced by the perimeter of an exterior non-Type-0 beam when
    ''' SteelBeamHelpers reports that the beam's perimeter is larger.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional ByVal a As Single = 1,
                                           Optional ByVal b As Integer = 0,
                                           Optional ByVal c As Boolean = False)
        Dim res As Single
        res = Math.PI * Me.Diameter


        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                If Not Me.PositionedBeams(i - 1).IsInterior Then
                    If Me.PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        res = Math.Max(res, SteelBeamHelpers.steelBeamPerimeter(Me.PositionedBeams(i - 1).SteelSection))
                    End If
                End If
            Next
        End If
        Return res
    End Function

    ''' <summary>
    ''' The constructor runs first with defaults; the stored fields are then overwritten. The lists
    ''' are filled through the copy helpers rather than by sharing this object's items. The closing
    ''' ParametrizationConcreteSection call is needed because the constructor built the derived
    ''' section from the defaults, not from the copied values. EquivalentInertia and EquivalentArea
    ''' are not assigned; getI and getA recompute them.
    ''' </summary>
    Public Overrides Function cloneMe()
        Dim r As ReinforcedConcreteSection = New ReinforcedConcreteSection(Me.Name)

        r.SectionType = Me.SectionType
        r.Diameter = Me.Diameter
        r.InnerDiameter = Me.InnerDiameter
        r.ConcreteCover = Me.ConcreteCover
        r.hcClear = Me.hcClear
        r.ClearanceType = Me.ClearanceType
        r.Nlong = Me.Nlong

        r.Along = Me.Along
        r.Nbundle = Me.Nbundle
        r.Atrans = Me.Atrans
        r.Strans = Me.Strans

        r.nameLong = Me.nameLong
        r.nameTrans = Me.nameTrans

        r.ConcreteId = Me.ConcreteId
        r.SteelRebarId = Me.SteelRebarId

        r.hasUserDefinedReinforcement = Me.hasUserDefinedReinforcement
        If Me.hasUserDefinedReinforcement Then
            For i = 1 To Me.UserRebars.Count
                r.UserRebars.Add(SectionModule.copyReinforcmentLayer(Me.UserRebars(i - 1)))

            Next
        End If

        r.hasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                r.PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))
            Next
        End If
        r.ParametrizationConcreteSection()
        Return r
    End Function


    ''' <summary>
    ''' The section reports no omega value; this override always returns 0.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef delta As Object = False, Optional ByRef r As Object = 0, Optional ByRef T As Object = 0) As Object
        Return 0
    End Function

    ''' <summary>
    ''' define must run before inputDrawdata and rendering, since it attaches the helper to the
    ''' picture box. The bar diameter is rebuilt from Along. scale, viewFlip and sunken are not
    ''' used.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef pb As PictureBox, ByRef g As Graphics, Optional ByVal scale As Single = 1, Optional ByVal viewFlip As Integer = 0, Optional ByVal sunken As Boolean = False)

        GraphicsHollow.define(pb, pb.BackColor, False, 0)

        GraphicsHollow.inputDrawdata(Me.Diameter, Me.InnerDiameter, Me.ConcreteCover, Me.Nbundle, Me.Nlong, Math.Sqrt(Me.Along * 4 / Math.PI), Nbundle, Me.PositionedBeams, Me.hasSteelBeams, Me.hasUserDefinedReinforcement, Me.UserRebars, Me.Prestress)


        GraphicsHollow.rendering(g)
    End Sub

    Public Overrides Sub DrawSide(ByRef pb As PictureBox, ByRef g As Graphics, ByRef b As BufferedGraphics,
                                  ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal ry As Single, ByVal rx As Single, ByVal rz As Single, Optional ByVal sunken As Boolean = False, Optional ByVal onThiseismicImpact As Integer = 0)
        SideGraphics.define(pb, pb.BackColor, True, b)
        ' Only the outer diameter, converted by GeneralInfo().x, reaches the side view. The
        ' rotation arguments are passed in the order rz, z, ry, rx, which differs from this
        ' method's parameter order.
        SideGraphics.inputDrawdata(Me.Diameter * CountryLookup.GeneralInfo().x, x, y, rz, z, ry, rx)
        SideGraphics.Draw()

    End Sub

    ''' <summary>
    ''' Writes one "Element" node whose child names must match the cases in ReadFromXML. Numbers and
    ''' Booleans are converted to text implicitly. UnitSystem is written but ReadFromXML does not
    ''' read it back. The layer and beam lists are written only when their flags are True.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)


        x.WriteStartElement("Element")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("SectionType", Me.SectionType)
        x.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)


        x.WriteElementString("Name", Me.Name)

        x.WriteElementString("D", Me.Diameter)
        x.WriteElementString("D0", Me.InnerDiameter)
        x.WriteElementString("hc", Me.ConcreteCover)
        x.WriteElementString("Nlong", Me.Nlong)
        x.WriteElementString("Along", Me.Along)
        x.WriteElementString("Nbundle", Me.Nbundle)
        x.WriteElementString("Atrans", Me.Atrans)
        x.WriteElementString("Strans", Me.Strans)
        x.WriteElementString("Ieq", Me.EquivalentInertia)
        x.WriteElementString("Aeq", Me.EquivalentArea)
        x.WriteElementString("ConcreteId", Me.ConcreteId)
        x.WriteElementString("SteelRebarId", Me.SteelRebarId)
        x.WriteElementString("nameLong", Me.nameLong)
        x.WriteElementString("nameTrans", Me.nameTrans)
        x.WriteElementString("ClearanceType", Me.ClearanceType)
        x.WriteElementString("hcClear", Me.hcClear)

        x.WriteElementString("hasUserDefinedReinforcement", Me.hasUserDefinedReinforcement)
        If Me.hasUserDefinedReinforcement Then
            For i = 1 To Me.UserRebars.Count
                SteelBeamHelpers.WriteReinforcementLayerXML(x, ID, UserRebars(i - 1))
            Next
        End If

        x.WriteElementString("hasSteelBeams", Me.hasSteelBeams)

        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                SteelBeamHelpers.WritePositionedSteelBeamXML(Me.PositionedBeams(i - 1), x, ID)
            Next
        End If

        Me.Prestress.WriteXML(x, "PrestressParameters")

        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Matches children by LocalName and ignores unknown names. InnerText is converted implicitly
    ''' to each field's type, so text that is not numeric or Boolean throws. Beams and layers are
    ''' appended, not replacing existing entries, so reading into a populated object adds to its
    ''' lists. The closing parametrization rebuilds SectionConcreteSection from the loaded values.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As System.Xml.XmlNode)
        For Each a As System.Xml.XmlNode In xL.ChildNodes
            Select Case a.LocalName
                Case "Name"
                    Me.Name = a.InnerText
                Case "D"
                    Me.Diameter = a.InnerText
                Case "D0"
                    Me.InnerDiameter = a.InnerText
                Case "hc"
                    Me.ConcreteCover = a.InnerText
                Case "Nlong"
                    Me.Nlong = a.InnerText
                Case "Along"
                    Me.Along = a.InnerText
                Case "Nbundle"
                    Me.Nbundle = a.InnerText
                Case "Atrans"
                    Me.Atrans = a.InnerText
                Case "Strans"
                    Me.Strans = a.InnerText
                Case "Ieq"
                    Me.EquivalentInertia = a.InnerText
                Case "Aeq"
                    Me.EquivalentArea = a.InnerText
                Case "ConcreteId"
                    Me.ConcreteId = a.InnerText
                Case "SteelRebarId"
                    Me.SteelRebarId = a.InnerText
                Case "nameLong"
                    Me.nameLong = a.InnerText
                Case "nameTrans"
                    Me.nameTrans = a.InnerText
                Case "ClearanceType"
                    Me.ClearanceType = a.InnerText
                Case "hcClear"
                    Me.hcClear = a.InnerText
                Case "hasSteelBeams"
                    Me.hasSteelBeams = a.InnerText
                Case "PositionedBeam"
                    Me.PositionedBeams.Add(New SectionModule.PositionedSteelBeam)
                    SteelBeamHelpers.ReadPositionedSteelBeamXML(Me.PositionedBeams(Me.PositionedBeams.Count - 1), a)
                Case "hasUserDefinedReinforcement"
                    Me.hasUserDefinedReinforcement = a.InnerText
                Case "UserRebars"
                    Me.UserRebars.Add(New SectionModule.ReinforcementLayer)
                    SteelBeamHelpers.ReadReinforcementLayerXML(a, Me.UserRebars(Me.UserRebars.Count - 1))
                Case "PrestressParameters"
                    Me.Prestress.ReadXML(a.ChildNodes)
            End Select
        Next
        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' Produces the geometry of the concrete section in the form we need for column design.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ParametrizationConcreteSection()
        ' Every call replaces SectionConcreteSection with a new ConcreteSection of type 7. Any
        ' reference taken earlier through getConcreteSection then points to the old instance.
        Dim i As Integer

        Me.SectionConcreteSection = New SectionModule.ConcreteSection(0)

        Me.SectionConcreteSection.Name = Me.Name
        Me.SectionConcreteSection.Type = 7
        Me.SectionConcreteSection.ConcMatIndex = Me.ConcreteId
        Me.SectionConcreteSection.RebarMatIndex = Me.SteelRebarId
        Me.SectionConcreteSection.Height = Me.Diameter

        Me.SectionConcreteSection.Dinside = Me.InnerDiameter
        Me.SectionConcreteSection.RStop(0).CentreCoord = Me.ConcreteCover
        ' ReDim with no Preserve leaves RStop with a single empty slot. That slot is filled with a
        ' new RebarGroup before its members are set.
        ReDim Me.SectionConcreteSection.RStop(0)
        Me.SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        Me.SectionConcreteSection.RStop(0).Bar.Diameter = Math.Sqrt(4 * Me.Along / Math.PI)
        Me.SectionConcreteSection.RStop(0).Bar.Name = Me.nameLong
        Me.SectionConcreteSection.RStop(0).Bar.SteelArea = Me.Along
        Me.SectionConcreteSection.RStop(0).Position2 = Me.Nlong
        Me.SectionConcreteSection.RStop(0).CentreCoord = Me.ConcreteCover
        Me.SectionConcreteSection.RStop(0).Cclear = Me.hcClear
        Me.SectionConcreteSection.ClearanceType = Me.ClearanceType

        ' The bottom group receives the same bar, count and cover as the top group, so the ring of
        ' bars is described symmetrically. RSbot(0) is used as the new ConcreteSection provides
        ' it.
        Me.SectionConcreteSection.RSbot(0).Bar.Diameter = Math.Sqrt(4 * Me.Along / Math.PI)
        Me.SectionConcreteSection.RSbot(0).Bar.Name = Me.nameLong
        Me.SectionConcreteSection.RSbot(0).Bar.SteelArea = Me.Along
        Me.SectionConcreteSection.RSbot(0).Position2 = Me.Nlong
        Me.SectionConcreteSection.RSbot(0).CentreCoord = Me.ConcreteCover

        Me.SectionConcreteSection.ShearRebar.SteelArea = Me.Atrans
        Me.SectionConcreteSection.ShearRebar.Name = Me.nameTrans
        Me.SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(4 * Me.Atrans / Math.PI)

        Me.SectionConcreteSection.UseUserRebars = Me.hasUserDefinedReinforcement
        If Me.hasUserDefinedReinforcement Then
            ' Layers are deep-copied through copyReinforcmentLayer, so later edits to UserRebars
            ' do not reach this section.
            Me.SectionConcreteSection.UserRebars.Clear()
            For i = 1 To Me.UserRebars.Count
                Me.SectionConcreteSection.UserRebars.Add(SectionModule.copyReinforcmentLayer(Me.UserRebars(i - 1)))
            Next
        End If

        Me.SectionConcreteSection.HasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                ' Beams are added through copyPositionedSteelBeam, matching how cloneMe and the
                ' reverse parametrization copy them.
                Me.SectionConcreteSection.SteelBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))
            Next
        End If

        ' Copies this object's prestress settings into the concrete section;
        ' ParametrizationFromConcreteSection uses the same call in the opposite direction.
        Me.Prestress.Copy(Me.SectionConcreteSection.Prestress)
    End Sub
    ''' <summary>
    ''' Inverse of ParametrizationConcreteSection. Only RStop(0) is read, not RSbot, and Nbundle,
    ''' Strans and the equivalent properties are left unchanged. Both lists are cleared before
    ''' refilling, so repeated calls do not duplicate entries. A Nothing list on the source is
    ''' treated as empty.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef SectionConcreteSection As SectionModule.ConcreteSection)
        Me.Name = SectionConcreteSection.Name
        Me.Diameter = SectionConcreteSection.Height
        Me.InnerDiameter = SectionConcreteSection.Dinside
        Me.ConcreteCover = SectionConcreteSection.RStop(0).CentreCoord
        Me.Along = SectionConcreteSection.RStop(0).Bar.SteelArea
        Me.Nlong = SectionConcreteSection.RStop(0).Position2
        Me.nameLong = SectionConcreteSection.RStop(0).Bar.Name
        Me.Atrans = SectionConcreteSection.ShearRebar.SteelArea
        Me.nameTrans = SectionConcreteSection.ShearRebar.Name

        Me.ConcreteId = SectionConcreteSection.ConcMatIndex
        Me.SteelRebarId = SectionConcreteSection.RebarMatIndex


        Me.hcClear = SectionConcreteSection.RStop(0).Cclear
        Me.ClearanceType = SectionConcreteSection.ClearanceType

        Me.UserRebars.Clear()
        Me.hasUserDefinedReinforcement = SectionConcreteSection.UseUserRebars
        If Me.hasUserDefinedReinforcement Then
            If SectionConcreteSection.UserRebars IsNot Nothing Then
                For i = 1 To SectionConcreteSection.UserRebars.Count
                    Me.UserRebars.Add(SectionModule.copyReinforcmentLayer(SectionConcreteSection.UserRebars(i - 1)))
                Next
            End If
        End If


        Me.PositionedBeams.Clear()
        Me.hasSteelBeams = SectionConcreteSection.HasSteelBeams
        If Me.hasSteelBeams Then
            If SectionConcreteSection.SteelBeams IsNot Nothing Then
                For i = 1 To SectionConcreteSection.SteelBeams.Count
                    Me.PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(SectionConcreteSection.SteelBeams(i - 1)))
                Next
            End If
        End If


        SectionConcreteSection.Prestress.Copy(Me.Prestress)
    End Sub

    ''' <summary>
    ''' Requires SectionConcreteSection. It sets design strengths for the material code chosen by
    ''' Direction, then builds the strong-axis state and envelope with 0.005 as the strain-type
    ''' argument. Next it copies the section and builds the weak-axis state from that copy with a
    ''' resource value and the True flag in GenerateEnvelope. Both envelopes share the same phiMAT.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ByVal Direction As Object)
        Dim phiMAT As Double
        '---major
        Me.StrongAxisAnalysis = New SectionAnalysis.SectionState
        Me.SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        Me.SectionConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(Direction))
        Me.StrongAxisAnalysis.SetFromConcreteSection(Me.SectionConcreteSection, 0.005, False, False, False, 0, False, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)

        phiMAT = CodeSettings.CodeSetting.Return_PHI_MAT(False, False)
        Me.StrongAxisAnalysis.GenerateEnvelope(CountryLookup.Project3D.RebarSteel,
                                            CountryLookup.Project3D.Concrete,
                                            Me.SectionConcreteSection,
                                            SlabDesign.MaterialCodes(Direction), phiMAT,
                                            CountryLookup.Project3D.GeneralInfo,
                                            False, False, 0.005)


        '---minor
        Me.DetailedConcreteSection = New SectionModule.ConcreteSection(0)
        ' The weak-axis analysis works on this copy, so the two states never share one
        ' ConcreteSection instance.
        Me.SectionConcreteSection.Copy(Me.DetailedConcreteSection)
        Me.DetailedConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        Me.DetailedConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(Direction))

        Me.WeakAxisAnalysis = New SectionAnalysis.SectionState


        Me.WeakAxisAnalysis.SetFromConcreteSection(Me.DetailedConcreteSection, BinaryResources.GetDouble(12), False, False, False, 0, False, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Me.WeakAxisAnalysis.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, Me.DetailedConcreteSection, SlabDesign.MaterialCodes(Direction), phiMAT, CountryLookup.Project3D.GeneralInfo, False, True, BinaryResources.GetDouble(12))


    End Sub

    ''' <summary>
    ''' Needs ParametrizationConcreteDetailedSection to have run first, or StrongAxisAnalysis is
    ''' Nothing. The one-element array is passed to the check routine, which fills it, and is
    ''' returned as is.
    ''' </summary>
    Public Function GetChecks(ByVal fors As Object, ByVal applyColumnFactor As Object) As Object
        Dim res(0) As SlabDesign.ConcreteCheckResults
        Me.StrongAxisAnalysis.Calculate_CombinedSTRChecks(fors, res, applyColumnFactor, False)
        Return res
    End Function

    ''' <summary>
    ''' Same as GetChecks, but checked against WeakAxisAnalysis.
    ''' </summary>
    Public Function GetChecksYY(ByVal fors As Object, ByVal applyColumnFactor As Object) As Object
        Dim res(0) As SlabDesign.ConcreteCheckResults
        Me.WeakAxisAnalysis.Calculate_CombinedSTRChecks(fors, res, applyColumnFactor, False)
        Return res
    End Function


    ''' <summary>
    ''' Refreshes the material strengths and returns the live section object itself, so a caller's
    ''' edits change this section's state.
    ''' </summary>
    Public Function getConcreteSection() As Object
        Me.SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        Return Me.SectionConcreteSection

    End Function

    Public Function getDetailedSection()
        Return Me.StrongAxisAnalysis
    End Function

    Public Function getDetailedSectionYY()
        Return Me.WeakAxisAnalysis
    End Function


    ''' <summary>
    ''' Converts units inside the concrete section and then copies the results back into the public
    ''' fields. The two steps must run in this order. Fields that ParametrizationFromConcreteSection
    ''' does not read, such as Nbundle and Strans, are not converted.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        Me.SectionConcreteSection.ModifyUnits(U, DoRound)
        Me.ParametrizationFromConcreteSection(Me.SectionConcreteSection)
    End Sub
    ''' <summary>
    ''' Returns a text for the column chosen by a: 0 for the material, 1 for the reinforcement kind,
    ''' 2 for an empty confinement entry and 3 for the dimensions. Any other a leaves res as
    ''' Nothing.
    ''' </summary>
    Public Function quickSummary(ByVal a As Integer) As Object
        Dim res As String
        Select Case a
            Case 0 'D - D0
                res = "Concrete"
            Case 1 'reinforcement
                If Me.hasSteelBeams And Me.PositionedBeams.Count > 0 Then
                    Dim s As String = ""
                    For i = 1 To Me.PositionedBeams.Count
                        s = s & " " & Me.PositionedBeams(i - 1).SteelSection.DES
                    Next
                    res = "Multiply laterally supported steel beams"
                Else
                    res = "Laterrally supported steel beam"
                End If

            Case 2 'confinenment
                res = ""
            Case 3 'design parameters
                res = " D*" & Me.Diameter & CountryLookup.GeneralInfo().d & " - " & " Dint⁎" & Me.InnerDiameter & CountryLookup.GeneralInfo().d
                If Me.SectionConcreteSection IsNot Nothing Then
                    Dim reinf As Double = Me.SectionConcreteSection.ReturnReinforcementPercent
                    ' The reinforcement ratio is appended only above 0.005, rounded to two
                    ' decimals.
                    If reinf > 0.005 Then
                        res = res & " " & GeometryHelpers.GREEK_R & "" & Math.Round(reinf, 2) & " Reinfrocement"
                    End If
                End If
        End Select
        Return res
    End Function
    ''' <summary>
    ''' Returns a 3×2 table of label/value pairs, one row each for reinforcement, geometry and
    ''' rebar. The bar count and name appear only for user-defined reinforcement. Width and Height
    ''' are not used.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal details As Boolean = False,
                                                    Optional ByRef Width As Single = 0,
                                                    Optional ByRef Height As Single = 0) As Object

        Dim res(2, 1) As String
        res(0, 0) = "No Designing Available"
        '---steel reinforcement
        If Me.hasSteelBeams And Me.PositionedBeams.Count > 0 Then
            Dim s As String = ""
            For i = 1 To Me.PositionedBeams.Count
                s = s & " " & Me.PositionedBeams(i - 1).SteelSection.DES
            Next
            res(0, 1) = "Steel reinforcement: " & s
        Else
            res(0, 1) = "Laterally supported steel beam"
        End If


        res(1, 0) = "Section: "
        res(1, 1) = " D*" & Me.Diameter & CountryLookup.GeneralInfo().d & " x " & " Dint⁎" & Me.InnerDiameter & CountryLookup.GeneralInfo().d
        res(2, 0) = TextDecoder.Decode("", 60287)
        If Me.hasUserDefinedReinforcement Then
            res(2, 1) = Me.Nlong & " Φ" & Me.nameLong
        Else
            res(2, 1) = "Predefined Reinforcement"
        End If

        If Me.SectionConcreteSection IsNot Nothing Then
            Dim reinf As Double = Me.SectionConcreteSection.ReturnReinforcementPercent
            ' The same 0.005 threshold and rounding as quickSummary. The suffix text comes from
            ' TextDecoder.
            If reinf > 0.005 Then
                res(2, 1) = res(2, 1) & " " & GeometryHelpers.GREEK_R & "" & Math.Round(reinf, 2) & TextDecoder.Decode("", 62960)
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Collects everything needed to draw this section in 3D into one SectionGraphicsStorage.
    ''' SectionPlaceInBridge is the offset of this section's first vertex in a shared vertex buffer,
    ''' and every index array is shifted by it. Side faces and side wires are built only when
    ''' DrawSide is set.
    ''' </summary>
    Public Function DrawSection3D(ByVal cx As Object, ByVal cy As Object, ByVal zC As Object, ByVal SectionPlaceInBridge As Object, ByVal DrawSide As Object, ByVal Yrotation As Object, ByVal Xrotation As Object, ByVal Zrotation As Object, ByVal CurvatureRotation As Object, Optional ByVal EIoBridgeRotation As Object = 0) As Object
        Dim res As New SectionGraphicsStorage
        res.Sectionvertices = Me.SectionVertices(cx, cy, zC, Yrotation, Xrotation, Zrotation)
        res.Wirevertices = Me.SectionWireVertices(cx, cy, zC, Yrotation, Xrotation, Zrotation, CurvatureRotation)
        res.Sectionindices = Me.SectionIndices(SectionPlaceInBridge)
        res.Sectioncolors = Me.SectionColors(EIoBridgeRotation)
        res.Wireindices = Me.WireIndices(SectionPlaceInBridge)
        res.Wirecolors = Me.WireColors()
        If DrawSide Then
            res.SideIndices = Me.SideIndices(SectionPlaceInBridge)
            res.WireSideIndices = Me.WireSideIndices(SectionPlaceInBridge)
        End If

        res.renderingstyle = 0
        Return res

    End Function


    ''' <summary>
    ''' Produces a flat x,y,z array. The outer ring comes first; the inner ring starts at a fixed
    ''' resource offset. Each ring has the same resource-defined point count, and the radius is
    ''' diameter·GeneralInfo().x/2. Every triple is then rotated about the centre (cx, cy, zC).
    ''' </summary>
    Public Function SectionVertices(ByVal cx As Object, ByVal cy As Object, ByVal zC As Object, ByVal Yrotation As Object, ByVal Xrotation As Object, ByVal Zrotation As Object) As Object
        Dim L(BinaryResources.GetInt(169) - 1) As Single
        Dim R As Double = Me.Diameter * CountryLookup.GeneralInfo().x                   'm
        Dim R0 As Double = Me.InnerDiameter * CountryLookup.GeneralInfo().x
        Dim i As Integer

        For i = 1 To BinaryResources.GetInt(77)
            L(3 * (i - 1)) = cx + R / 2 * Math.Cos(i / BinaryResources.GetDouble(135) * 2 * Math.PI)       'outer circle of tube
            L(3 * (i - 1) + 1) = cy + R / 2 * Math.Sin(i / BinaryResources.GetDouble(135) * 2 * Math.PI)
            L(3 * (i - 1) + 2) = zC

        Next
        For i = 1 To BinaryResources.GetInt(77)
            L(3 * (i - 1) + BinaryResources.GetInt(843)) = cx + R0 / 2 * Math.Cos(i / BinaryResources.GetDouble(135) * 2 * Math.PI)   'inner circle of tube
            L(3 * (i - 1) + 1 + BinaryResources.GetInt(843)) = cy + R0 / 2 * Math.Sin(i / BinaryResources.GetDouble(135) * 2 * Math.PI)
            L(3 * (i - 1) + 2 + BinaryResources.GetInt(843)) = zC

        Next

        ' Count(L)/3 is the number of stored points, so the rotation also reaches any slots the
        ' two rings leave at zero.
        For j As Double = 1 To System.Linq.Enumerable.Count(L) / 3
            Me.rotatePoint(L(3 * (j - 1)), L(3 * (j - 1) + 1), L(3 * (j - 1) + 2), cx, cy, zC, Yrotation, Xrotation, Zrotation)
        Next


        Return L
    End Function

    ''' <summary>
    ''' Builds one quad per step, joining outer points i and i+1 to the matching inner points. The
    ''' inner points are found by adding the ring's point count, which is the same resource count
    ''' SectionVertices uses per ring. The closing quad after the loop joins the last point back to
    ''' point 0 on both rings.
    ''' </summary>
    Public Function SectionIndices(ByVal SectionPlaceInBridge As Object) As Object
        Dim i As Integer
        Dim ii As Integer
        Dim M(BinaryResources.GetInt(882) - 1) As Integer


        For i = 0 To BinaryResources.GetInt(76)                                                          'Walls
            M(4 * i) = SectionPlaceInBridge + i
            M(4 * i + 1) = SectionPlaceInBridge + i + 1
            M(4 * i + 2) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i + 1
            M(4 * i + 3) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i

        Next
        'Final Rectangle of walls
        ii = BinaryResources.GetInt(43)
        M(4 * ii) = SectionPlaceInBridge + ii
        M(4 * ii + 1) = SectionPlaceInBridge
        M(4 * ii + 2) = SectionPlaceInBridge + BinaryResources.GetInt(77)
        M(4 * ii + 3) = SectionPlaceInBridge + BinaryResources.GetInt(77) + ii

        Return M
    End Function

    ''' <summary>
    ''' All three channels get the same value, so every vertex is a shade of grey. With
    ''' EIoBridgeRotation at 0 the shade follows a sine of the point index; otherwise it follows a
    ''' cosine. Both rings use identical shading.
    ''' </summary>
    Public Function SectionColors(ByVal EIoBridgeRotation As Object) As Object
        Dim colors(BinaryResources.GetInt(169) - 1) As Single
        Dim i As Integer
        'Colors and Displacements of Walls
        If (EIoBridgeRotation = 0) Then
            For i = 1 To BinaryResources.GetInt(77)
                colors(3 * i - 3) = BinaryResources.GetDouble(1637) + Math.Sin(i * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
                colors(3 * i - 2) = BinaryResources.GetDouble(1637) + Math.Sin(i * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
                colors(3 * i - 1) = BinaryResources.GetDouble(1637) + Math.Sin(i * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
            Next

            For i = 1 To BinaryResources.GetInt(77)
                colors(3 * i - 3 + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(1637) + Math.Sin(i * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
                colors(3 * i - 2 + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(1637) + Math.Sin(i * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
                colors(3 * i - 1 + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(1637) + Math.Sin(i * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
            Next
        Else
            For i = 1 To BinaryResources.GetInt(77)
                colors(3 * i - 3) = BinaryResources.GetDouble(2) - Math.Cos(i * 2 * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(3 * i - 2) = BinaryResources.GetDouble(2) - Math.Cos(i * 2 * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(3 * i - 1) = BinaryResources.GetDouble(2) - Math.Cos(i * 2 * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
            Next

            For i = 1 To BinaryResources.GetInt(77)
                colors(3 * i - 3 + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(2) - Math.Cos(i * 2 * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(3 * i - 2 + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(2) - Math.Cos(i * 2 * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(3 * i - 1 + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(2) - Math.Cos(i * 2 * Math.PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
            Next
        End If


        Return colors
    End Function


    ''' <summary>
    ''' Builds two quads per step. Each quad joins a ring segment to the same segment wT positions
    ''' lower in the shared buffer, one for the outer ring and one for the inner ring offset by the
    ''' ring point count. The quads after the loop close each ring back to point 0. A negative
    ''' result appears if SectionPlaceInBridge is smaller than wT.
    ''' </summary>
    Public Function SideIndices(ByVal SectionPlaceInBridge As Object) As Object
        Dim i As Integer
        Dim ii As Integer
        Dim wT As Integer = BinaryResources.GetInt(291)
        Dim M(BinaryResources.GetInt(1084) - 1) As Integer


        For i = 0 To BinaryResources.GetInt(76)
            M(8 * i) = SectionPlaceInBridge + i
            M(8 * i + 1) = SectionPlaceInBridge + i + 1
            M(8 * i + 2) = SectionPlaceInBridge + i + 1 - wT
            M(8 * i + 3) = SectionPlaceInBridge + i - wT

            M(8 * i + 4) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i
            M(8 * i + 5) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i + 1
            M(8 * i + 6) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i + 1 - wT
            M(8 * i + 7) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i - wT

        Next
        'Final Rectangle of walls
        ii = BinaryResources.GetInt(43)
        M(8 * ii) = SectionPlaceInBridge + ii
        M(8 * ii + 1) = SectionPlaceInBridge
        M(8 * ii + 2) = SectionPlaceInBridge - wT
        M(8 * ii + 3) = SectionPlaceInBridge + ii - wT

        M(8 * ii + 4) = SectionPlaceInBridge + BinaryResources.GetInt(77) + ii
        M(8 * ii + 5) = SectionPlaceInBridge + BinaryResources.GetInt(77)
        M(8 * ii + 6) = SectionPlaceInBridge + BinaryResources.GetInt(77) - wT
        M(8 * ii + 7) = SectionPlaceInBridge + BinaryResources.GetInt(77) + ii - wT

        Return M
    End Function

    ''' <summary>
    ''' Computes the same rings as SectionVertices. CurvatureRotation is not used.
    ''' </summary>
    Public Function SectionWireVertices(ByVal cx As Object, ByVal cy As Object, ByVal zC As Object, ByVal Yrotation As Object, ByVal Xrotation As Object, ByVal Zrotation As Object, ByVal CurvatureRotation As Object) As Object
        Dim L(BinaryResources.GetInt(169) - 1) As Single
        Dim R As Double = Me.Diameter * CountryLookup.GeneralInfo().x                   'm
        Dim R0 As Double = Me.InnerDiameter * CountryLookup.GeneralInfo().x
        Dim i As Integer

        For i = 1 To BinaryResources.GetInt(77)
            L(3 * (i - 1)) = cx + R / 2 * Math.Cos(i / BinaryResources.GetDouble(135) * 2 * Math.PI)       'outer circle of tube
            L(3 * (i - 1) + 1) = cy + R / 2 * Math.Sin(i / BinaryResources.GetDouble(135) * 2 * Math.PI)
            L(3 * (i - 1) + 2) = zC

        Next
        For i = 1 To BinaryResources.GetInt(77)
            L(3 * (i - 1) + BinaryResources.GetInt(843)) = cx + R0 / 2 * Math.Cos(i / BinaryResources.GetDouble(135) * 2 * Math.PI)   'inner circle of tube
            L(3 * (i - 1) + 1 + BinaryResources.GetInt(843)) = cy + R0 / 2 * Math.Sin(i / BinaryResources.GetDouble(135) * 2 * Math.PI)
            L(3 * (i - 1) + 2 + BinaryResources.GetInt(843)) = zC

        Next

        For j As Double = 1 To System.Linq.Enumerable.Count(L) / 3
            Me.rotatePoint(L(3 * (j - 1)), L(3 * (j - 1) + 1), L(3 * (j - 1) + 2), cx, cy, zC, Yrotation, Xrotation, Zrotation)
        Next


        Return L
    End Function

    ''' <summary>
    ''' Uses four indices per step, unlike SectionIndices. They form two line segments: outer i to
    ''' i+1 and inner i to i+1, closed back to point 0 after the loop.
    ''' </summary>
    Public Function WireIndices(ByVal SectionPlaceInBridge As Object) As Object
        Dim i As Integer
        Dim ii As Integer
        Dim M(BinaryResources.GetInt(882) - 1) As Integer


        For i = 0 To BinaryResources.GetInt(76)                                                          'Walls
            M(4 * i) = SectionPlaceInBridge + i
            M(4 * i + 1) = SectionPlaceInBridge + i + 1
            M(4 * i + 2) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i
            M(4 * i + 3) = SectionPlaceInBridge + BinaryResources.GetInt(77) + i + 1

        Next
        'Final Rectangle of walls
        ii = BinaryResources.GetInt(43)
        M(4 * ii) = SectionPlaceInBridge + ii
        M(4 * ii + 1) = SectionPlaceInBridge
        M(4 * ii + 2) = SectionPlaceInBridge + BinaryResources.GetInt(77) + ii
        M(4 * ii + 3) = SectionPlaceInBridge + BinaryResources.GetInt(77)

        Return M
    End Function

    ''' <summary>
    ''' Every wire vertex is black, because a new Single array holds only zeros.
    ''' </summary>
    Public Function WireColors() As Object
        Dim colors(BinaryResources.GetInt(169) - 1) As Single
        Return colors
    End Function

    ''' <summary>
    ''' Builds line pairs (i−1, i) around a single ring, so the side wire traces one circle. The two
    ''' slots after the loop hold the closing segment from the last point back to point 0.
    ''' </summary>
    Public Function WireSideIndices(ByVal SectionPlaceInBridge As Object) As Object
        Dim i As Integer
        Dim M(BinaryResources.GetInt(291) - 1) As Integer

        For i = 1 To BinaryResources.GetInt(43)
            M(2 * (i - 1)) = SectionPlaceInBridge + (i - 1)
            M(2 * (i - 1) + 1) = SectionPlaceInBridge + i

        Next
        'Final segment of the circle
        M(BinaryResources.GetInt(288)) = SectionPlaceInBridge + 0
        M(BinaryResources.GetInt(286)) = SectionPlaceInBridge + BinaryResources.GetInt(43)

        Return M
    End Function

    ''' <summary>
    ''' The point is moved to the origin at (cx, cy, zC), rotated, and moved back. Angles are in
    ''' radians and zero angles are skipped. The order Z, then the parameter named Yrotation (y–z
    ''' plane), then Xrotation (z–x plane) matters, since rotations do not commute. For example,
    ''' Zrotation π/2 turns a relative (1, 0) into (0, 1). The ByRef arguments receive the result.
    ''' </summary>
    Public Sub rotatePoint(ByRef x As Object, ByRef y As Object, ByRef z As Object, ByVal cx As Object, ByVal cy As Object, ByVal zC As Object, ByVal Yrotation As Object, ByVal Xrotation As Object, ByVal Zrotation As Object)
        Dim x1 As Single
        Dim y1 As Single
        Dim z1 As Single
        x = x - cx
        y = y - cy
        z = z - zC
        If (Zrotation <> 0) Then
            x1 = x * Math.Cos(Zrotation) - y * Math.Sin(Zrotation)
            y1 = x * Math.Sin(Zrotation) + y * Math.Cos(Zrotation)
            x = x1
            y = y1
        End If
        If (Yrotation <> 0) Then
            y1 = y * Math.Cos(Yrotation) - z * Math.Sin(Yrotation)
            z1 = y * Math.Sin(Yrotation) + z * Math.Cos(Yrotation)
            z = z1
            y = y1
        End If
        If (Xrotation <> 0) Then
            z1 = z * Math.Cos(Xrotation) - x * Math.Sin(Xrotation)
            x1 = z * Math.Sin(Xrotation) + x * Math.Cos(Xrotation)
            x = x1
            z = z1
        End If
        x = x + cx
        y = y + cy
        z = z + zC
    End Sub

    Public Sub adjustNumVertexes()

    End Sub

    ''' <summary>
    ''' Sums the concrete annulus area times the concrete's g and, for every beam including interior
    ''' ones, the steel area times the g of steel entry 0. The total is divided by the product of
    ''' Water.Height and ProjectInfo.v of the first design section, so either value being zero
    ''' breaks the result.
    ''' </summary>
    Public Function getMass()
        Dim resVol As Double = Math.PI * (Me.Diameter ^ 2 - Me.InnerDiameter ^ 2) / 4 * CountryLookup.Concrete(Me.ConcreteId).g
        If Me.hasSteelBeams Then
            For i = 1 To Me.PositionedBeams.Count
                resVol = resVol + CountryLookup.Steel(0).g * Me.PositionedBeams(i - 1).SteelSection.A
            Next
        End If
        Return resVol / (CountryLookup.Project3D.DesignSections(0).Water.Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
    End Function

    'now create the parameters for the concrete cc element with circular fibers 
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)

        ' Lengths are scaled by x, areas by x² and torsion constants by x⁴. Stresses and moduli
        ' use du: 1/x² when UnitSystem is 0, and the factor s otherwise.
        Dim x4 As Double = CountryLookup.GeneralInfo().x ^ 4
        Dim x2 As Double = CountryLookup.GeneralInfo().x ^ 2
        Dim x As Double = CountryLookup.GeneralInfo().x
        Dim du As Double
        If CountryLookup.GeneralInfo().UnitSystem = 0 Then
            du = 1 / CountryLookup.GeneralInfo().x ^ 2
        Else
            du = CountryLookup.GeneralInfo().s
        End If
        Dim ku As Double = du

        'longitudinal reinf area
        Dim As1 As Single = Me.Along
        Dim nl As Single = Me.Nlong
        'inside diameter of circular section
        Dim Dinside As Single = Me.InnerDiameter

        'confined concrete
        Dim concrc As New concPopovic
        ' The confined core and the cover are both given the same strength, the strain 0.003 and
        ' the same modulus; only their ids differ.
        concrc.id = materialId

        concrc.inputconcrete(CountryLookup.Concrete(Me.ConcreteId).Fc * ku, 0.003, CountryLookup.Concrete(Me.ConcreteId).E * du)
        concrc.printmaterial(concrc.id)

        'unconfined concrete
        Dim concreteCover As New concPopovic
        concreteCover.id = materialId + 1

        concreteCover.inputconcrete(CountryLookup.Concrete(Me.ConcreteId).Fc * ku, 0.003, CountryLookup.Concrete(Me.ConcreteId).E * du)
        concreteCover.printmaterial(concreteCover.id)
        Dim r As New steel01
        r.id = materialId + 2
        ' The rebar material takes its strength from the steel table entry's Fc.
        r.inputsteel(CountryLookup.RebarSteel(Me.SteelRebarId).Fc * ku, CountryLookup.RebarSteel(Me.SteelRebarId).E * du)
        r.printmaterial(r.id)

        Dim fn As New ConcreteCirHollow
        ' The ring section receives the core, cover and rebar material ids, along with the scaled
        ' void, outer diameter, cover depth, bar count and bar area.
        fn.inputConcreteCircularHollow(concrc.id, concreteCover.id, r.id, Dinside * x, Diameter * x, Me.ConcreteCover * x, nl, As1 * x2, CountryLookup.Concrete(Me.ConcreteId).E * du)

        Dim r1 As Double

        If Me.hasSteelBeams Then


            For i = 1 To Me.PositionedBeams.Count
                Dim BM As SteelBeamXml.SteelBeamSection = Me.PositionedBeams(i - 1).SteelSection
                Dim steelMaterial As New steel01
                ' Beam materials follow the three base ids. For example, materialId 10 gives beams
                ' 13, 14, and so on.
                steelMaterial.id = materialId + 2 + i

                steelMaterial.inputsteel(BM.Fy * ku, BM.E * du)
                steelMaterial.printmaterial(steelMaterial.id)


                If BM.Type = 0 Then    'if we have a W profile steel beam
                    fn.InputIbeam(steelMaterial.id, BM.bf * x, BM.D * x, BM.tw * x, BM.tf * x, BM.E * du, BM.J * x4)

                ElseIf BM.Type = 1 Then    'if we have a pipe
                    fn.InputPipe(steelMaterial.id, BM.D * x, BM.tP * x, BM.E * du)

                ElseIf BM.Type = 2 Then
                    ' For Type 2, D is passed as both side dimensions, giving a square hollow
                    ' section. Types other than 0, 1 and 2 get a material but no shape.
                    fn.InputHS(steelMaterial.id, BM.D * x, BM.D * x, BM.tP * x, BM.E * du)

                End If
            Next

        End If

        ' Value passed to PrintSection: the concrete modulus in stress units, divided by a
        ' resource constant, times the annulus inertia in model units.
        r1 = CountryLookup.Concrete(Me.ConcreteId).E * du / BinaryResources.GetDouble(52) * (Math.PI * Me.Diameter ^ 4 / 64 - Math.PI * Dinside ^ 4 / 64)

        fn.PrintSection(sectionId, r1)
        ' sectionId is stored before it is incremented, so the field holds the id just printed.
        ' For example, 5 is printed and stored, and the caller gets 6.
        Me.OpenseesSectionid = sectionId 'do this before updating
        sectionId = sectionId + 1

        ' Moves past the three base materials and one per beam. The count of PositionedBeams is
        ' added even when hasSteelBeams is False.
        materialId = materialId + 3 + Me.PositionedBeams.Count


    End Sub
End Class
