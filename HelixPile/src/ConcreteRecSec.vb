''' <summary>
''' Models a rectangular reinforced concrete section. The section can also hold embedded steel
''' beams, user-placed rebar layers and prestress, and the overridden getters supply its stiffness,
''' area, mass and size to the analysis. The public fields are the editable input.
''' ParametrizationConcreteSection copies them into the ConcreteSection held in
''' SectionConcreteSection, and ParametrizationFromConcreteSection copies them back, so whichever
''' side changed must be pushed to the other. ParametrizationConcreteDetailedSection builds two
''' SectionState objects from the held section, one per axis, and GetChecks and GetChecksYY need
''' them first. The same fields drive XML save and load, 2D and 3D drawing, text summaries and
''' GenerateSection, which prints material and section definitions using consecutive ids.
''' </summary>
Friend Class ConcreteRecSec
    Inherits ParentSection

    ''' <summary>
    ''' Written to XML as SectionType but not read back by ReadFromXML, so a loaded section keeps
    ''' the value 1 set here.
    ''' </summary>
    Public SectionType As Integer = 1
    Public W As Single 'Section width
    Public H As Single 'Section height
    'Rebar
    Public hcH As Single
    Public hcW As Single
    ''' <summary>
    ''' Passed as Cclear to both the top and bottom rebar groups of the held ConcreteSection.
    ''' </summary>
    Public hcClear As Single 'Reinforcement clear cover
    Public ClearanceType As Integer
    'number of rebars
    Public NlongTop As Single
    Public NlongBottom As Single
    Public NameLongTop As String
    Public NameLongBottom As String
    Public NlongLeft As Single
    Public NlongRight As Single
    Public DlongTop As Single
    Public DlongBottom As Single
    Public DlongRight As Single
    Public DlongLeft As Single
    'Trans Reinforcement
    Public Atrans As Single
    Public Strans As Single
    ''' <summary>
    ''' Private and not written to XML; ReadFromXML looks up the stirrup bar by this name as it
    ''' stands when the load finishes, so the value set by the constructor governs a freshly read
    ''' section.
    ''' </summary>
    Dim NameTrans As String
    Public Nstirrups As Integer


    ''' <summary>
    ''' Cache of the last computed inertia: getI and getIz both overwrite it, and it is saved to and
    ''' restored from XML as is.
    ''' </summary>
    Public Ieq As Single
    Public Aeq As Single

    Public ConcreteId As Integer
    Public SteelRebarId As Integer

    Public ShearSpace As Single
    ''' <summary>
    ''' Rebuilt from scratch by every ParametrizationConcreteSection call; callers outside the class
    ''' receive this same instance from getConcreteSection, not a copy.
    ''' </summary>
    Friend SectionConcreteSection As ConcreteSection
    ''' <summary>
    ''' Stays Nothing until ParametrizationConcreteDetailedSection runs; GetChecks and
    ''' getDetailedSection rely on it.
    ''' </summary>
    Friend DetailedSection As SectionAnalysis.SectionState
    'Transverse
    Friend SectionConcreteSectionYY As ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState

    'User reinforcement
    Public hasUserDefinedReinforcement As Boolean
    Public UserRebars As New List(Of ReinforcementLayer)

    'Steel Beams
    Public hasSteelBeams As Boolean
    Public PositionedBeams As New List(Of PositionedSteelBeam)

    Public SectionGraphics As New GraphicsConcreteRec
    Public SideGraphics As New GraphicsConcreteRecSide
    'Prestress
    Public PRS As New PrestressParameters
    ''' <summary>
    ''' Counts match the 3D buffers built below: 4 vertices of 3 coordinates each (12), a 4-index
    ''' face, 16 side indices (4 quads), and 8 wire and 8 wire-side indices (4 line pairs).
    ''' </summary>
    Public numVertex As Integer = 12
    Public numIndices As Integer = 4
    Public numSideNdices As Integer = 16

    Public numWireIndices As Integer = 8
    Public numWireSideIndices As Integer = 8

    ''' <summary>
    ''' Builds a 20 by 30 section with 4 top and 4 bottom bars of the bar at index 3 of the bar
    ''' table and stirrups of the bar at index 1. It then calls ParametrizationConcreteSection so
    ''' SectionConcreteSection is never Nothing after construction.
    ''' </summary>
    Sub New(name)

        Me.Name = name
        ConcreteId = 0
        SteelRebarId = 0

        W = 20
        H = 30
        hcH = 1.0F
        hcW = 1.0F

        NlongTop = 4
        NlongBottom = 4
        NlongLeft = 0
        NlongRight = 0

        DlongTop = MOD_Concrete.Rebars(3).Diameter
        DlongBottom = MOD_Concrete.Rebars(3).Diameter
        DlongRight = 0
        DlongLeft = 0

        NameLongTop = MOD_Concrete.Rebars(3).Name
        NameLongBottom = MOD_Concrete.Rebars(3).Name
        NameTrans = MOD_Concrete.Rebars(1).Name
        Atrans = MOD_Concrete.Rebars(1).SteelArea

        Strans = 10
        Nstirrups = 1
        ShearSpace = 6
        ' Must come last so the held ConcreteSection reflects all defaults set above.
        Me.ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Clamps both material indexes down to the last entry of the global material arrays so later
    ''' lookups stay in range, e.g. ConcreteId 7 with an upper bound of 4 becomes 4; it does not
    ''' raise a negative index and returns no value.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        SteelRebarId = Math.Min(SteelRebarId, ModMain.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, ModMain.Concrete.GetUpperBound(0))
    End Function

    ''' <summary>
    ''' Section modulus of elasticity is taken from the concrete only; steel beams enter the
    ''' stiffness through the modular ratio in getI, getIz and getA instead.
    ''' </summary>
    Public Overrides Function getE()
        Return ModMain.Concrete(ConcreteId).E
    End Function


    ''' <summary>
    ''' Gross inertia of the rectangle about the axis along W, W*H^3/12, plus each steel beam
    ''' transformed to concrete by Em/Ec. Every beam counts, including interior ones. With W=20 and
    ''' H=30 the concrete part is 20*27000/12 = 45000.
    ''' </summary>
    Public Overrides Function getI(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        Ieq = W * H ^ 3 / 12
        If hasSteelBeams Then
            Dim Em, Ec As Single
            Dim Ixx, Iyy, Teta, A As Single
            Ec = ModMain.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                Em = PositionedBeams(i - 1).SteelSection.E
                Ixx = PositionedBeams(i - 1).SteelSection.Ixx
                Iyy = PositionedBeams(i - 1).SteelSection.Iyy
                ' Rotation is stored in degrees; converting to radians feeds the standard
                ' rotated-axis inertia formula below.
                Teta = PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2
                A = PositionedBeams(i - 1).SteelSection.A
                ' Rotated inertia (Ixx+Iyy)/2 + (Ixx-Iyy)/2*cos(2*theta) plus the parallel-axis
                ' term A*CentroidY^2. At rotation 0 the bracket gives Ixx, and at 90 degrees
                ' cos(pi) = -1 so it gives Iyy.
                Ieq += Em / Ec * ((Ixx + Iyy) / 2 + (Ixx - Iyy) / 2 * Math.Cos(2 * Teta) + A * PositionedBeams(i - 1).CentroidY ^ 2)
            Next
        End If

        ' The result is also left in Ieq as a side effect.
        Return Ieq

    End Function
    ''' <summary>
    ''' Inertia about the other axis, W^3*H/12, e.g. 8000*30/12 = 20000 for a 20 by 30 section. It
    ''' also writes Ieq, so after getElasticSection calls getI then getIz, Ieq holds this value.
    ''' </summary>
    Function getIz(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        Ieq = W ^ 3 * H / 12
        If hasSteelBeams Then
            Dim Em, Ec As Single
            Dim Ixx, Iyy, Teta, A As Single
            Ec = ModMain.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                Em = PositionedBeams(i - 1).SteelSection.E
                Ixx = PositionedBeams(i - 1).SteelSection.Ixx
                Iyy = PositionedBeams(i - 1).SteelSection.Iyy
                ' Adding pi/2 swaps the roles of Ixx and Iyy in the formula below, so a beam at
                ' rotation 0 contributes Iyy; the parallel-axis term still uses CentroidY.
                Teta = Math.PI / 2 + PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2
                A = PositionedBeams(i - 1).SteelSection.A

                Ieq += Em / Ec * ((Ixx + Iyy) / 2 + (Ixx - Iyy) / 2 * Math.Cos(2 * Teta) + A * PositionedBeams(i - 1).CentroidY ^ 2)

            Next
        End If

        Return Ieq

    End Function
    ''' <summary>
    ''' No value of this kind for a rectangular concrete section; every argument is ignored.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef tampered = False, Optional ByRef previousSectionid = 0, Optional ByRef Li = 0)
        Return 0
    End Function
    ''' <summary>
    ''' Equivalent area in concrete units: W*H plus Em/Ec times the area of each beam whose
    ''' IsInterior is False. The result is also stored in Aeq.
    ''' </summary>
    Public Overrides Function getA(Optional Isplugged As Boolean = False, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        Aeq = W * H
        If hasSteelBeams Then
            Dim Em, Ec As Single
            Ec = ModMain.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = True Then
                    Continue For
                End If
                Em = PositionedBeams(i - 1).SteelSection.E
                Aeq += Em / Ec * PositionedBeams(i - 1).SteelSection.A
            Next

        End If
        Return Aeq
    End Function
    ''' <summary>
    ''' Like getA but adds raw steel area without the modular ratio, again skipping interior beams;
    ''' the result also overwrites Aeq.
    ''' </summary>
    Public Overrides Function getAbearing(Optional Isplugged As Boolean = False, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        Aeq = W * H
        If hasSteelBeams Then
            Dim Em, Ec As Single
            Ec = ModMain.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = True Then
                    Continue For
                End If
                Aeq += PositionedBeams(i - 1).SteelSection.A
            Next

        End If
        Return Aeq
    End Function
    ''' <summary>
    ''' Always 0 for this section; Isplugged is ignored.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional Isplugged As Boolean = False)

        Return 0
    End Function
    ''' <summary>
    ''' Assembles the elastic properties by calling each getter and scaling it. getA, getI and getIz
    ''' overwrite Aeq and Ieq as a side effect, and scaleA scales mass as well as area.
    ''' </summary>
    Public Overrides Function getElasticSection(id, scaleA, scaleX, scaleE, scaleI, Optional istapered = False, Optional ByRef previoussectionid = 0, Optional ByRef percentage = 1)


        Dim e As New ElasticSection
        e.inputElastic(id, scaleA * getA, scaleE * getE, scaleI * getI, scaleI * getIz, scaleA * getMass, scaleX * getD, scaleX * getDside)
        Return e
    End Function

    ''' <summary>
    ''' Returns the equivalent area from getA, so it also refreshes Aeq; isPlugged is not used.
    ''' </summary>
    Public Function getVolume(ByRef isPlugged)
        Return getA()

    End Function

    ''' <summary>
    ''' Outer size across W, enlarged to the depth of the largest beam whose IsInterior is False and
    ''' whose type is not null_Section, e.g. W=20 with a 25-deep exterior beam gives 25.
    ''' </summary>
    Public Overrides Function getD(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

        Dim D_ As Single
        D_ = W
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = True Then
                    Continue For
                End If
                If PositionedBeams(i - 1).SteelSection.Type = Section_Type.null_Section Then
                    Continue For
                End If
                D_ = Math.Max(D_, PositionedBeams(i - 1).SteelSection.D)
            Next
        End If
        Return D_
    End Function
    ''' <summary>
    ''' Same rule as getD but starting from H, so an exterior beam deeper than H sets this size.
    ''' </summary>
    Public Overrides Function getDside(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional tampered As Boolean = False)

        Dim D_ As Single
        D_ = H
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = True Then
                    Continue For
                End If
                If PositionedBeams(i - 1).SteelSection.Type = Section_Type.null_Section Then
                    Continue For
                End If
                D_ = Math.Max(D_, PositionedBeams(i - 1).SteelSection.D)
            Next
        End If
        Return D_
    End Function
    ''' <summary>
    ''' Rectangle perimeter 2W+2H, replaced by an exterior beam's perimeter only when that is
    ''' larger; perimeters are not summed.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

        Dim P As Single = 2 * W + 2 * H
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If PositionedBeams(i - 1).IsInterior = True Then
                    Continue For
                End If
                If PositionedBeams(i - 1).SteelSection.Type = Section_Type.null_Section Then
                    Continue For
                End If
                P = Math.Max(P, SteelBeamHelpers.steelBeamPerimeter(PositionedBeams(i - 1).SteelSection))
            Next
        End If
        Return P
    End Function
    ''' <summary>
    ''' Returns 0 as soon as any beam's IsInterior is False, otherwise 1. That includes the case of
    ''' hasSteelBeams set with an empty beam list.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count

                If PositionedBeams(i - 1).IsInterior = False Then
                    Return 0
                End If
            Next

            Return 1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' The constructor already builds a default held section; fields are then copied over it and
    ''' ParametrizationConcreteSection runs again at the end so the clone's held section matches its
    ''' fields.
    ''' </summary>
    Overridable Function cloneMe()
        Dim c As New ConcreteRecSec(Me.Name)
        c.SectionType = Me.SectionType
        c.W = Me.W
        c.hcW = Me.hcW
        c.H = Me.H
        c.hcH = Me.hcH
        c.hcClear = Me.hcClear
        c.ClearanceType = Me.ClearanceType

        c.NlongTop = Me.NlongTop
        c.NlongBottom = Me.NlongBottom
        c.NlongRight = Me.NlongRight
        c.NlongLeft = Me.NlongLeft
        c.DlongTop = Me.DlongTop
        c.DlongBottom = Me.DlongBottom
        c.DlongRight = Me.DlongRight
        c.DlongLeft = Me.DlongLeft


        c.Atrans = Me.Atrans
        c.Strans = Me.Strans
        c.ShearSpace = Me.ShearSpace
        c.Nstirrups = Me.Nstirrups


        c.Ieq = Me.Ieq
        c.Aeq = Me.Aeq

        c.ConcreteId = Me.ConcreteId
        c.SteelRebarId = Me.SteelRebarId
        c.NameLongTop = Me.NameLongTop
        c.NameLongBottom = Me.NameLongBottom
        c.NameTrans = Me.NameTrans
        c.hasUserDefinedReinforcement = Me.hasUserDefinedReinforcement
        ' User layers and beams are deep-copied through helpers, and only when their flag is set,
        ' so a clone with a flag off starts with an empty list even if the source list has items.
        If Me.hasUserDefinedReinforcement = True Then
            For i = 1 To Me.UserRebars.Count
                c.UserRebars.Add(copyReinforcmentLayer(Me.UserRebars(i - 1)))
            Next
        End If
        c.hasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams = True Then
            For i = 1 To Me.PositionedBeams.Count
                c.PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))
            Next
        End If
        ' Copy writes this object's prestress into the clone's PRS, the same direction used in
        ' ParametrizationConcreteSection.
        Me.PRS.Copy(c.PRS)
        c.ParametrizationConcreteSection()
        Return c
    End Function


    ''' <summary>
    ''' Hands the current fields straight to SectionGraphics each time, so the picture reflects the
    ''' fields even if the held ConcreteSection is stale.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

        SectionGraphics.define(illustration, illustration.BackColor, False, 0)


        SectionGraphics.inputDrawdata(W, H, hcW, hcH, DlongTop, DlongBottom, DlongLeft, DlongRight, NlongTop, NlongBottom, NlongLeft, NlongRight, Nstirrups, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, UserRebars, PRS)
        SectionGraphics.rendering(graphics)

    End Sub
    Public Overrides Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, Lall As Single, DL As Single, Li As Single, scaleX As Single, scaleY As Single, pointofAxis As Single, Optional isNonPrismatic As Boolean = False, Optional previousSectionId As Integer = 0)

        SideGraphics.define(illustration, illustration.BackColor, True, mybuffer)
        ' H is multiplied by the project's ConvDX before drawing; the other lengths are passed as
        ' given by the caller.
        SideGraphics.inputDrawdata(H * CountryLookup.GeneralInfo().ConvDX, Lall, DL, pointofAxis, Li, scaleX, scaleY)
        SideGraphics.draw()

    End Sub

    ''' <summary>
    ''' Writes one NonHelicalSection element with the given ID. Numbers and Booleans become text
    ''' through implicit conversion, and each user layer and beam is written as its own child
    ''' element.
    ''' </summary>
    Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
        x.WriteStartElement("NonHelicalSection")
        x.WriteAttributeString("ID", ID)

        x.WriteElementString("SectionType", SectionType)



        ' The project unit system is stored with the values so a reader can tell which units W, H
        ' and the other lengths are in.
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Name)

        x.WriteElementString("W", W)
        x.WriteElementString("hcW", hcW)
        x.WriteElementString("H", H)
        x.WriteElementString("hcH", hcH)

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

        x.WriteElementString("Ieq", Ieq)
        x.WriteElementString("Aeq", Aeq)


        x.WriteElementString("ShearSpace", ShearSpace)

        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("SteelRebarId", SteelRebarId)


        x.WriteElementString("ClearanceType", ClearanceType)

        x.WriteElementString("hcClear", hcClear)


        x.WriteElementString("hasUserDefinedReinforcement", hasUserDefinedReinforcement)
        If hasUserDefinedReinforcement = True Then
            For i = 1 To UserRebars.Count
                WriteReinforcementLayerXML(x, ID, UserRebars(i - 1))
            Next
        End If
        x.WriteElementString("hasSteelBeams", hasSteelBeams)
        If hasSteelBeams = True Then
            For i = 1 To PositionedBeams.Count
                WritePositionedSteelBeamXML(PositionedBeams(i - 1), x, ID)
            Next
        End If
        ' Prestress data goes under the name PRS; ReadFromXML matches it by the element name
        ' PrestressParameters.
        PRS.WriteXML(x, "PRS")

        x.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Matches children by LocalName and ignores unknown ones; InnerText is converted to each
    ''' field's type implicitly, so malformed numbers throw. Beams and layers are appended to the
    ''' existing lists, so the section should start with empty lists.
    ''' </summary>
    Sub ReadFromXML(ByRef xL As Xml.XmlNode)

        For Each xFL As Xml.XmlNode In xL.ChildNodes

            Select Case xFL.LocalName
                Case "Name"
                    Name = xFL.InnerText

                Case "H"
                    H = xFL.InnerText
                Case "hcH"
                    hcH = xFL.InnerText

                Case "W"
                    W = xFL.InnerText
                Case "hcW"
                    hcW = xFL.InnerText


                Case "NlongTop"
                    NlongTop = xFL.InnerText
                Case "NlongBottom"
                    NlongBottom = xFL.InnerText
                Case "NlongLeft"
                    NlongLeft = xFL.InnerText
                Case "NlongRight"
                    NlongRight = xFL.InnerText

                Case "DlongTop"
                    DlongTop = xFL.InnerText
                Case "DlongBottom"
                    DlongBottom = xFL.InnerText
                Case "DlongLeft"
                    DlongLeft = xFL.InnerText
                Case "DlongRight"
                    DlongRight = xFL.InnerText

                Case "Nstirrups"
                    Nstirrups = xFL.InnerText

                Case "Atrans"
                    Atrans = xFL.InnerText
                Case "Strans"
                    Strans = xFL.InnerText
                Case "Ieq"
                    Ieq = xFL.InnerText
                Case "Aeq"
                    Aeq = xFL.InnerText
                Case "ConcreteId"
                    ConcreteId = xFL.InnerText
                Case "SteelRebarId"
                    SteelRebarId = xFL.InnerText
                Case "ShearSpace"
                    ShearSpace = xFL.InnerText

                Case "hasSteelBeams"
                    hasSteelBeams = xFL.InnerText

                ' Each beam element adds a new entry regardless of where hasSteelBeams appears in
                ' the file.
                Case "PositionedSteelBeam"
                    PositionedBeams.Add(New PositionedSteelBeam)
                    ReadPositionedSteelBeamXML(PositionedBeams(PositionedBeams.Count - 1), xFL)
                Case "hasUserDefinedReinforcement"
                    hasUserDefinedReinforcement = xFL.InnerText
                Case "ReinforcementLayer"
                    UserRebars.Add(New ReinforcementLayer)
                    ReadReinforcementLayerXML(xFL, UserRebars(UserRebars.Count - 1))

                Case "PrestressParameters"
                    PRS.ReadXML(xFL.ChildNodes)
            End Select
        Next
        ' The variable is named as a diameter but holds a steel area. When the bar named by
        ' NameTrans has a positive area that differs from the loaded Atrans, the table value
        ' replaces it.
        Dim TransRebarDiameter As Double = MOD_Concrete.RebarFrom(MOD_Concrete.Rebars, NameTrans).SteelArea
        If TransRebarDiameter > 0 And TransRebarDiameter <> Atrans Then
            Atrans = TransRebarDiameter
        End If
        ' Rebuilds the held ConcreteSection from the loaded fields; anything not read above keeps
        ' its earlier value.
        ParametrizationConcreteSection()

    End Sub
    ''' <summary>
    ''' Replaces SectionConcreteSection with a new ConcreteSection built from the fields. It sets
    ''' one top and one bottom rebar group, the stirrup data, deep copies of user layers and beams,
    ''' and the prestress. Call it after any field change so the analysis sees the change.
    ''' </summary>
    Public Sub ParametrizationConcreteSection()
        SectionConcreteSection = New ConcreteSection(1)
        SectionConcreteSection.Name = Me.Name
        SectionConcreteSection.Type = 0
        SectionConcreteSection.ConcMatIndex = Me.ConcreteId
        SectionConcreteSection.RebarMatIndex = Me.SteelRebarId
        SectionConcreteSection.Height = Me.H
        SectionConcreteSection.FlangeWidth = Me.W
        ' Flange width and web thickness are both W, which makes the flanged section rectangular.
        SectionConcreteSection.WebThickness = Me.W
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RStop(0).Bar.Diameter = Me.DlongTop
        SectionConcreteSection.RStop(0).Bar.Name = Me.NameLongTop
        ' Bar area comes from the diameter, not from the bar table, e.g. a diameter of 16 gives
        ' 16^2*pi/4 = 201.06.
        SectionConcreteSection.RStop(0).Bar.SteelArea = (Me.DlongTop ^ 2) * Math.PI / 4
        SectionConcreteSection.RStop(0).Position2 = Me.NlongTop
        ' Both groups use hcH as their CentreCoord; hcW is not passed to the held section.
        SectionConcreteSection.RStop(0).CentreCoord = Me.hcH

        ReDim SectionConcreteSection.RSbot(0)
        SectionConcreteSection.RSbot(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RSbot(0).Bar.Diameter = Me.DlongBottom
        SectionConcreteSection.RSbot(0).Bar.Name = Me.NameLongBottom
        SectionConcreteSection.RSbot(0).Bar.SteelArea = (Me.DlongBottom ^ 2) * Math.PI / 4
        SectionConcreteSection.RSbot(0).Position2 = Me.NlongBottom
        SectionConcreteSection.RSbot(0).CentreCoord = Me.hcH

        SectionConcreteSection.ShearSpacingVertical = Me.ShearSpace
        SectionConcreteSection.RSbot(0).Cclear = Me.hcClear
        SectionConcreteSection.RStop(0).Cclear = Me.hcClear
        SectionConcreteSection.ClearanceType = Me.ClearanceType

        SectionConcreteSection.ShearRebar.SteelArea = Me.Atrans
        SectionConcreteSection.ShearRebar.Name = Me.NameTrans
        ' Stirrup diameter is recovered from its area, e.g. Atrans 78.54 gives sqrt(78.54*4/pi) =
        ' 10.
        SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(Me.Atrans * 4 / Math.PI)
        SectionConcreteSection.N_stirrup_legs = Me.Nstirrups


        SectionConcreteSection.UseUserRebars = Me.hasUserDefinedReinforcement

        If Me.hasUserDefinedReinforcement = True Then
            ' User layers are copied only when the new section already has a list to add to.
            If SectionConcreteSection.UserRebars IsNot Nothing Then
                For i = 1 To Me.UserRebars.Count
                    SectionConcreteSection.UserRebars.Add(copyReinforcmentLayer(Me.UserRebars(i - 1)))
                Next
            End If
        End If




        SectionConcreteSection.HasSteelBeams = Me.hasSteelBeams
        If Me.hasSteelBeams = True Then

            For i = 1 To Me.PositionedBeams.Count
                SectionConcreteSection.SteelBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(Me.PositionedBeams(i - 1)))

            Next

        End If
        Me.PRS.Copy(Me.SectionConcreteSection.Prestress)
    End Sub
    ''' <summary>
    ''' Inverse of ParametrizationConcreteSection: reads fields back from the given section, copies
    ''' that section into SectionConcreteSection, and rebuilds the user layer, beam and prestress
    ''' data from it.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef concretesection As ConcreteSection)

        Me.H = concretesection.Height
        Me.W = concretesection.FlangeWidth
        Me.Name = concretesection.Name

        Me.DlongTop = concretesection.RStop(0).Bar.Diameter
        Me.NameLongTop = concretesection.RStop(0).Bar.Name
        ' Overwrites the diameter read just above with one derived from the bar area, so area
        ' governs, e.g. area 201.06 gives 16.
        Me.DlongTop = Math.Sqrt(concretesection.RStop(0).Bar.SteelArea * 4 / System.Math.PI)

        Me.NlongTop = concretesection.RStop(0).Position2
        Me.hcH = concretesection.RStop(0).CentreCoord

        Me.DlongBottom = concretesection.RSbot(0).Bar.Diameter
        Me.NameLongBottom = concretesection.RSbot(0).Bar.Name
        Me.DlongBottom = Math.Sqrt(concretesection.RSbot(0).Bar.SteelArea * 4 / System.Math.PI)
        Me.NlongBottom = concretesection.RSbot(0).Position2
        ' hcW is taken from the bottom group's CentreCoord, while hcH comes from the top group.
        Me.hcW = concretesection.RSbot(0).CentreCoord

        Me.Atrans = concretesection.ShearRebar.SteelArea
        Me.NameTrans = concretesection.ShearRebar.Name
        Me.Nstirrups = concretesection.N_stirrup_legs
        Me.ConcreteId = concretesection.ConcMatIndex
        Me.SteelRebarId = concretesection.RebarMatIndex
        Me.ShearSpace = concretesection.ShearSpacingVertical
        ' Only the top group's clear cover is read back into hcClear.
        Me.hcClear = concretesection.RStop(0).Cclear
        Me.ClearanceType = concretesection.ClearanceType
        ' Copies the incoming section into the existing held instance, so SectionConcreteSection
        ' must not be Nothing here.
        concretesection.Copy(Me.SectionConcreteSection)


        ' Lists are cleared before refilling, so a flag that is off leaves them empty.
        Me.UserRebars.Clear()
        hasUserDefinedReinforcement = concretesection.UseUserRebars
        If hasUserDefinedReinforcement = True Then
            If concretesection.UserRebars IsNot Nothing Then
                For i = 1 To concretesection.UserRebars.Count
                    UserRebars.Add(copyReinforcmentLayer(concretesection.UserRebars(i - 1)))
                Next
            End If
        End If

        Me.PositionedBeams.Clear()
        hasSteelBeams = concretesection.HasSteelBeams
        If hasSteelBeams = True Then
            If concretesection.SteelBeams IsNot Nothing Then
                For i = 1 To concretesection.SteelBeams.Count
                    PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(concretesection.SteelBeams(i - 1)))
                Next
            End If

        End If
        concretesection.Prestress.Copy(PRS)
    End Sub

    ''' <summary>
    ''' Sets a square section of side H with equal top and bottom reinforcement, stirrups from the
    ''' first table bar, two stirrup legs, and no steel beams. The held ConcreteSection is not
    ''' rebuilt here, so ParametrizationConcreteSection must run afterwards.
    ''' </summary>
    Friend Sub WizardInput(H, hc, Dlong, Nlong, namelong, concreteId, steelrebarId)
        Me.W = H
        Me.H = H
        Me.hcH = hc
        Me.hcW = hc
        Me.DlongTop = Dlong
        Me.DlongBottom = Dlong
        Me.NlongTop = Nlong
        Me.NlongBottom = Nlong
        Me.NameLongTop = namelong
        Me.NameLongBottom = namelong
        Me.Atrans = MOD_Concrete.Rebars(0).SteelArea
        Me.NameTrans = MOD_Concrete.Rebars(0).Name
        Me.ConcreteId = concreteId
        Me.SteelRebarId = steelrebarId
        ' A single bar cannot be split into top and bottom groups, so it becomes one user layer of
        ' one bar at the origin, with area pi*Dlong^2/4.
        If Nlong = 1 Then
            Me.hasUserDefinedReinforcement = True
            Me.UserRebars.Clear()
            Dim ReinfL As New ReinforcementLayer
            ReinfL.X1 = 0
            ReinfL.Y1 = 0
            ReinfL.nBars = 1
            ReinfL.Bar.Diameter = Dlong
            ReinfL.Bar.Name = namelong
            ReinfL.Bar.SteelArea = Math.PI * Dlong ^ 2 / 4
            UserRebars.Add(ReinfL)
        Else
            Me.hasUserDefinedReinforcement = False
        End If
        Me.Nstirrups = 2

        Me.hasSteelBeams = False
    End Sub
    ''' <summary>
    ''' Needs SectionConcreteSection already built. It refreshes material strengths and design
    ''' values for the chosen code, then builds the envelope at angle 0 into DetailedSection.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ConcCodeIndex)

        Dim Phi As Double
        DetailedSection = New SectionAnalysis.SectionState
        Phi = GFRP_DesignCode.Return_PHI_MAT(True, True)
        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSection.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0R, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        DetailedSection.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSection, ConcreteCodes(ConcCodeIndex), Phi, MOD_3D_Project.Project3D.GeneralInfo, False, False, 0R)
        'Transverse---Start
        SectionConcreteSectionYY = New ConcreteSection(1)
        SectionConcreteSection.Copy(SectionConcreteSectionYY)
        SectionConcreteSectionYY.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSectionYY.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
        DetailedSectionYY = New SectionAnalysis.SectionState
        DetailedSectionYY.SetFromConcreteSection(SectionConcreteSectionYY, Math.PI / 2, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        DetailedSectionYY.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSectionYY, ConcreteCodes(ConcCodeIndex), Phi, MOD_3D_Project.Project3D.GeneralInfo, False, True, Math.PI / 2)
        'end
    End Sub
    ''' <summary>
    ''' Runs the combined checks on DetailedSection into a one-element result array, so
    ''' ParametrizationConcreteDetailedSection must have run first.
    ''' </summary>
    Function GetChecks(Myl, Fstr1)
        Dim checks(0) As ConcreteCheckResults
        DetailedSection.Calculate_CombinedSTRChecks(Myl, checks, Fstr1, True)
        Return checks
    End Function
    ''' <summary>
    ''' Same as GetChecks but against the transverse state built at pi/2.
    ''' </summary>
    Function GetChecksYY(Myl, Fstr1)
        Dim checks(0) As ConcreteCheckResults
        DetailedSectionYY.Calculate_CombinedSTRChecks(Myl, checks, Fstr1, True)
        Return checks
    End Function
    ''' <summary>
    ''' Refreshes material strengths from the global tables before handing out the shared held
    ''' instance; changes the caller makes to it affect this object.
    ''' </summary>
    Function getConcreteSection()

        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        Return Me.SectionConcreteSection

    End Function
    Function getDetailedSection()
        Return Me.DetailedSection

    End Function
    Function getDetailedSectionYY()
        Return Me.DetailedSectionYY

    End Function
    ''' <summary>
    ''' Converts the held section's units and then copies the converted values back into the fields,
    ''' so the held section must match the fields before this call.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SectionConcreteSection.ModifyUnits(U, DoRound)
        Me.ParametrizationFromConcreteSection(SectionConcreteSection)
    End Sub

    ''' <summary>
    ''' Type selects the text: 0 and 2 are fixed labels, 1 names the shape, and 3 gives dimensions
    ''' with the reinforcement ratio. Any other value leaves the result unset.
    ''' </summary>
    Function quickSummary(Type As Integer)


        If Type = 0 Then
            quickSummary = " Section "
        ElseIf Type = 1 Then
            If hasSteelBeams And PositionedBeams.Count > 0 Then
                Dim Des As String
                Des = ""
                For i = 1 To PositionedBeams.Count
                    Des &= ", " & PositionedBeams(i - 1).SteelSection.DES
                Next
                Return "Composite Rectangular Concrete"
            Else
                Return " Rectangular Concrete"
            End If
        ElseIf Type = 2 Then
            quickSummary = "Section Dimensions"
        ElseIf Type = 3 Then

            quickSummary = "B=" & W & CountryLookup.GeneralInfo().UnitD & ", H=" & H & CountryLookup.GeneralInfo().UnitD & ""
            If SectionConcreteSection IsNot Nothing Then
                Dim rhoTot As Double = SectionConcreteSection.ReturnReinforcementPercent()
                If rhoTot > 0 Then
                    ' Ratio rounded to two decimals and only shown when positive, e.g. 1.2345
                    ' becomes p= 1.23%.
                    quickSummary &= ", p= " & Math.Round(rhoTot, 2) & "%"
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a three-row table with labels in column 0 and values in column 1: shape with any
    ''' beam descriptions, dimensions in project units, and reinforcement with its ratio.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)
        Dim DESs(2, 1) As String

        DESs(0, 0) = "Section Shape"


        If hasSteelBeams And PositionedBeams.Count > 0 Then
            Dim Des As String
            Des = ""
            For i = 1 To PositionedBeams.Count
                Des &= ", " & PositionedBeams(i - 1).SteelSection.DES
            Next
            DESs(0, 1) = "Composite Rectangu Concrete " & " with" & Des
        Else
            DESs(0, 1) = " Rectangular Concrete"
        End If
        DESs(1, 0) = "Section Dimensions"

        DESs(1, 1) = "B=" & W & CountryLookup.GeneralInfo().UnitD & ", H=" & H & CountryLookup.GeneralInfo().UnitD


        DESs(2, 0) = "Section Reinforcement"
        ' Bar counts and names describe the top and bottom groups only when no user layers are
        ' used.
        If Not hasUserDefinedReinforcement Then
            DESs(2, 1) = "Top: " & NlongTop & " " & NameLongTop & ",Bot: " & NlongBottom & " " & NameLongBottom


        Else

            DESs(2, 1) = "User Defined"

        End If
        If SectionConcreteSection IsNot Nothing Then
            Dim rhoTot As Double = SectionConcreteSection.ReturnReinforcementPercent()
            If rhoTot > 0 Then
                DESs(2, 1) &= ", " & GREEK_R & "= " & Math.Round(rhoTot, 2) & "%"
            End If
        End If
        Return DESs
    End Function

    ''' <summary>
    ''' Packs one rectangular slice for 3D drawing. Side quads and wire links are added only when
    ''' connectWithPrevious is set, since they index the previous slice's four vertices at
    ''' vertexId-4.
    ''' </summary>
    Function DrawSection3D(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, Optional color = 0)
        Dim a As New SectionGraphicsStorage
        a.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        ' A second call builds a separate array with the same coordinates, so wire and face data
        ' do not share storage.
        a.Wirevertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        a.Sectionindices = SectionIndices(vertexId)


        a.Sectioncolors = SectionColors(color)
        a.Wireindices = WireIndices(vertexId)
        a.Wirecolors = WireColors()
        If connectWithPrevious = True Then
            a.SideIndices = SideIndices(vertexId)
            a.WireSideIndices = WireSideIndices(vertexId)
        End If

        a.renderingstyle = 0
        Return a
    End Function
    ''' <summary>
    ''' Rectangle centered on xc, yc at height zc, with H converted by ConvDX along x and W along y.
    ''' W=20, H=30 and a zero center give corners at x = plus or minus 15 and y = plus or minus 10,
    ''' which are then rotated about the center.
    ''' </summary>
    Function SectionVertices(xc, yc, zc, Optional thetax = 0, Optional thetay = 0, Optional thetaz = 0)
        Dim B, D As Double

        B = W * CountryLookup.GeneralInfo().ConvDX
        D = H * CountryLookup.GeneralInfo().ConvDX

        Dim sectionVerts() As Single

        sectionVerts = {xc - D / 2, yc - B / 2, zc,
                            xc + D / 2, yc - B / 2, zc,
                            xc + D / 2, yc + B / 2, zc,
                            xc - D / 2, yc + B / 2, zc}

        ' Four corners of three coordinates each, so the loop runs 12/3 = 4 times.
        For i = 1 To sectionVerts.Count / 3

            ' The corner's array elements are passed by reference, so the rotation is written back
            ' into sectionVerts.
            rotatePoint(sectionVerts(3 * (i - 1)), sectionVerts(3 * (i - 1) + 1), sectionVerts(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)

        Next

        Return sectionVerts
    End Function
    ''' <summary>
    ''' One quad face over the four vertices just placed starting at vertexId.
    ''' </summary>
    Function SectionIndices(vertexId)

        Dim sectionInds() As Integer = {vertexId + 0, vertexId + 1, vertexId + 2,
                                           vertexId + 3}

        Return sectionInds

    End Function
    ''' <summary>
    ''' Returns one RGB triple per vertex. With color 0 the four vertices get grays near 169/255
    ''' raised by up to 0.23 by sin(i*pi/4), which gives three distinct shades; any other color
    ''' gives a dark red that varies slightly per vertex.
    ''' </summary>
    Function SectionColors(color)
        Dim sectionCols(3 * 4 - 1) As Single
        'color=0 is for newly defined sections
        'other color is for sections referred by design member (it is for two section in the same verted)


        If color = 0 Then
            For i = 1 To 4
                sectionCols((3 * i) - 3) = 169 / 255 + Math.Sin(i * Math.PI / 4) * 0.23
                sectionCols((3 * i) - 2) = 169 / 255 + Math.Sin(i * Math.PI / 4) * 0.23
                sectionCols((3 * i) - 1) = 169 / 255 + Math.Sin(i * Math.PI / 4) * 0.23

            Next

        Else
            For i = 1 To 4
                sectionCols((3 * i) - 3) = 0.7 - Math.Cos(i * 2 * Math.PI / 33) * 0.05
                sectionCols((3 * i) - 2) = 0
                sectionCols((3 * i) - 1) = 0
            Next
        End If
        Return sectionCols
    End Function
    ''' <summary>
    ''' Four quads, each joining one edge of this slice to the same edge of the slice four indices
    ''' back, which closes the prism between consecutive sections.
    ''' </summary>
    Function SideIndices(vertexId)
        Dim numpointerpersection = 4

        Dim sideInds() As Integer =
               {vertexId, vertexId + 1, vertexId + 1 - numpointerpersection, vertexId - numpointerpersection,
                vertexId + 1, vertexId + 2, vertexId + 2 - numpointerpersection, vertexId + 1 - numpointerpersection,
                vertexId + 2, vertexId + 3, vertexId + 3 - numpointerpersection, vertexId + 2 - numpointerpersection,
                vertexId + 3, vertexId, vertexId - numpointerpersection, vertexId + 3 - numpointerpersection}
        Return sideInds

    End Function
    ''' <summary>
    ''' Four line segments as index pairs tracing the rectangle outline back to vertex 0.
    ''' </summary>
    Function WireIndices(vertexId)
        Dim SectionIndices() As Integer = {vertexId + 0, vertexId + 1, vertexId + 1, vertexId + 2,
                                           vertexId + 2, vertexId + 3, vertexId + 3, vertexId + 0}
        Return SectionIndices
    End Function
    ''' <summary>
    ''' Black for all four vertices.
    ''' </summary>
    Function WireColors()

        Dim wireCols(3 * 4 - 1) As Single


        For i = 1 To 4
            wireCols((3 * i) - 3) = 0
            wireCols((3 * i) - 2) = 0
            wireCols((3 * i) - 1) = 0
        Next
        Return wireCols
    End Function
    ''' <summary>
    ''' Four line segments linking each corner to the matching corner of the previous slice.
    ''' </summary>
    Function WireSideIndices(vertexId)
        Dim numpointerpersection = 4


        Dim sideIndices() As Integer =
               {vertexId, vertexId - numpointerpersection, vertexId + 1, vertexId + 1 - numpointerpersection,
                vertexId + 2, vertexId + 2 - numpointerpersection, vertexId + 3, vertexId + 3 - numpointerpersection}

        Return sideIndices

    End Function

    ''' <summary>
    ''' Moves the point to the center, rotates about z, then x, then y, and moves it back. Rotations
    ''' do not commute, so changing this order changes the result, and a zero angle skips its step.
    ''' </summary>
    Sub rotatePoint(ByRef x, ByRef y, ByRef z, xc, yc, zc, thetax, thetay, thetaz)


        Dim temp1, temp2 As Single

        x -= xc
        y -= yc
        z -= zc

        ' around z 
        If thetaz <> 0 Then

            temp1 = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            temp2 = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = temp1
            y = temp2


        End If
        If thetax <> 0 Then

            temp2 = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            temp1 = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = temp1
            y = temp2

        End If
        If thetay <> 0 Then

            temp1 = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            temp2 = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = temp2
            z = temp1

        End If

        x += xc
        y += yc
        z += zc
    End Sub


    ''' <summary>
    ''' Concrete weight per length W*H*g plus the steel weight for every beam, including interior
    ''' ones. The total is divided by the product of the first design section's Water.Height and its
    ''' ProjectInfo.ConvG.
    ''' </summary>
    Function getMass()
        Dim m As Double = W * H * ModMain.Concrete(ConcreteId).g
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                m = m + CountryLookup.Steel(0).g * PositionedBeams(i - 1).SteelSection.A
            Next
        End If
        Return m / (MOD_3D_Project.Project3D.DesignSections(0).Water.Height * MOD_3D_Project.Project3D.DesignSections(0).ProjectInfo.ConvG)
    End Function

    ''' <summary>
    ''' Prints the materials and one section for this rectangle and advances both counters. Concrete
    ''' uses materialId and materialId+1, rebar uses +2, and each beam uses +2+ib. With materialId
    ''' 10 and two beams the ids are 10 to 14, and the next free id is 15.
    ''' </summary>
    Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)


        Dim s As Double
        Dim mm4Con = Math.Pow(CountryLookup.GeneralInfo().ConvDX, 4)
        Dim mm2Con = Math.Pow(CountryLookup.GeneralInfo().ConvDX, 2)
        Dim mmCon = CountryLookup.GeneralInfo().ConvDX

        ' Stress factor s is 1/ConvDX^2 under unit system 1 and ConvE otherwise; it scales
        ' strengths and moduli.
        If CountryLookup.GeneralInfo().UnitSystem = 1 Then
            s = 1 / Math.Pow(CountryLookup.GeneralInfo().ConvDX, 2)
        Else
            s = CountryLookup.GeneralInfo().ConvE
        End If

        Dim cdefNewPtrCoreConcrete_ = hcH
        Dim nTop, nbot As Single
        nTop = NlongTop
        nbot = NlongBottom

        Dim AsTop As Single = DlongTop ^ 2 * Math.PI / 4.0F
        Dim AsBot As Single = DlongBottom ^ 2 * Math.PI / 4.0F

        ' Both concrete materials get the same strength, strain 0.002 and modulus, and differ only
        ' in id.
        Dim ConfstDetailingi_ = New concPopovic
        ConfstDetailingi_.id = materialId
        ConfstDetailingi_.inputconcrete(ModMain.Concrete(ConcreteId).Fc * s, 0.002, ModMain.Concrete(ConcreteId).E * s)
        ConfstDetailingi_.printmaterial(ConfstDetailingi_.id)
        Dim ConfstDetailingi_conf = New concPopovic
        ConfstDetailingi_conf.id = materialId + 1
        ConfstDetailingi_conf.inputconcrete(ModMain.Concrete(ConcreteId).Fc * s, 0.002, ModMain.Concrete(ConcreteId).E * s)
        ConfstDetailingi_conf.printmaterial(ConfstDetailingi_conf.id)
        Dim ConfstDetailingsteel As New steel01
        ConfstDetailingsteel.id = materialId + 2
        ConfstDetailingsteel.inputsteel(ModMain.RebarSteel(SteelRebarId).Fc * s, ModMain.RebarSteel(SteelRebarId).E * s)
        ConfstDetailingsteel.printmaterial(ConfstDetailingsteel.id)
        Dim Secti = New ConcreteRec
        ' Only the top bar count and area are passed to the section, with the next count argument
        ' given as 0.
        Secti.inputConcreteRectangular(ConfstDetailingi_.id, ConfstDetailingi_conf.id, ConfstDetailingsteel.id,
                                             W * mmCon, H * mmCon, cdefNewPtrCoreConcrete_ * mmCon, nTop, 0, AsTop * mm2Con,
                                              ModMain.Concrete(ConcreteId).E * s)


        If Me.hasSteelBeams Then
            For ib = 1 To PositionedBeams.Count
                Dim sB As SteelBeamXml.SteelBeamSection = PositionedBeams(ib - 1).SteelSection

                Dim ConfstDetailingsteel_ As New steel01
                ConfstDetailingsteel_.id = materialId + 2 + ib
                ConfstDetailingsteel_.inputsteel(sB.Fy * s, sB.E * s)
                ConfstDetailingsteel_.printmaterial(ConfstDetailingsteel_.id)

                ' Each beam type maps to one shape call, and the rest add nothing to the section.
                ' Their steel material is still printed and its id reserved.
                If sB.Type = Section_Type.hssshape Then
                    Secti.InputIbeam(ConfstDetailingsteel_.id, sB.bf * mmCon, sB.D * mmCon, sB.tw * mmCon, sB.tf * mmCon, sB.E * s, sB.J * mm4Con)

                ElseIf sB.Type = Section_Type.pipe_section Then
                    Secti.InputPipe(ConfstDetailingsteel_.id, sB.D * mmCon, sB.tP * mmCon, sB.E * s)
                ElseIf sB.Type = Section_Type.HSHAPE_BECAUSabovE_SHOULD_BE_SQUARE Then
                    Secti.InputHS(ConfstDetailingsteel_.id, sB.D * mmCon, sB.D * mmCon, sB.tP * mmCon, sB.E * s)
                End If
            Next
        End If
        Dim longSide As Single = Math.Max(Me.H, Me.W) * mmCon
        Dim shortSide As Single = Math.Min(Me.H, Me.W) * mmCon
        ' Torsion stiffness from the rectangle approximation a*b^3*(1/3 - 0.21*b/a*(1 -
        ' b^4/(12*a^4))), with modulus E*s/1.4. For 30 by 20 the bracket gives about 0.1956, so
        ' a*b^3 term is 240000*0.1956 = 46950.
        Dim D = ModMain.Concrete(ConcreteId).E * s / 1.4 * ((longSide) * (shortSide) ^ 3) * (1 / 3 - (0.21 * shortSide / (longSide)) * (1 - (shortSide ^ 4 / (12 * (longSide) ^ 4))))
        Secti.PrintSection(sectionId, D)
        Me.OpenseesSectionid = sectionId
        sectionId = sectionId + 1
        ' Adds the full beam count even when hasSteelBeams is False, so ids for listed beams are
        ' reserved either way.
        materialId = materialId + 3 + PositionedBeams.Count


    End Sub

    Sub adjustNumVertexes()

    End Sub


    ' SteelSection.Type codes as the section drawings read them (0 I shape, 1 pipe, 2 hollow
    ' rectangle); null_Section stands for a beam with no section.
    Private Enum Section_Type As Integer
        null_Section = -1
        hssshape = 0
        pipe_section = 1
        HSHAPE_BECAUSabovE_SHOULD_BE_SQUARE = 2
    End Enum
End Class
