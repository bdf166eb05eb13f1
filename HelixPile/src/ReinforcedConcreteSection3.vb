''' <summary>
''' Describes a rectangular concrete section of width W and height H, with top, bottom and side bar
''' rows, stirrups, optional user bar layers, optional embedded steel shapes and prestress data.
''' From these it derives the stiffness, area, size and mass values that getElasticSection passes to
''' the elastic model. ParametrizationConcreteSection copies the fields into SectionConcreteSection,
''' which ParametrizationConcreteDetailedSection turns into two SectionState objects (0 and 90
''' degrees) for GetChecks and GetChecksYY; ParametrizationFromConcreteSection copies the other way.
''' Within this class only the constructor, cloneMe and ReadFromXML rebuild SectionConcreteSection,
''' so after WizardInput or other field edits it must be rebuilt before the detailed states are
''' generated. The class also writes and reads XML, builds 3D drawing buffers and prints material
''' and section definitions in GenerateSection.
''' </summary>
Class ReinforcedConcreteSection3
    Inherits HelixPile.ParentSection

    ''' <summary>
    ''' Written to XML under the element name Type and copied by cloneMe.
    ''' </summary>
    Public SectionType As Integer = 1
    Public W As Single
    Public H As Single
    ''' <summary>
    ''' hcH becomes the CentreCoord of both the top and bottom RebarGroup and serves as the cover in
    ''' GenerateSection; hcW reaches drawing and XML, and is reset from the bottom group by
    ''' ParametrizationFromConcreteSection.
    ''' </summary>
    Public hcH As Single
    Public hcW As Single
    ''' <summary>
    ''' Becomes Cclear of both rebar groups, and is read back from the top group.
    ''' </summary>
    Public hcClear As Single
    Public ClearanceType As Integer
    ''' <summary>
    ''' Bar counts are Single and are passed as Position2 of the rebar groups; the left and right
    ''' counts and diameters go only to drawing, cloning and XML, because
    ''' ParametrizationConcreteSection builds only a top and a bottom group.
    ''' </summary>
    Public NlongTop As Single
    Public NlongBottom As Single
    Public RebarNameTop As String
    Public RebarNameBottom As String
    Public NlongLeft As Single
    Public NlongRight As Single
    Public DlongTop As Single
    Public DlongBottom As Single
    Public DlongRight As Single

    Public DlongLeft As Single

    ''' <summary>
    ''' Area of one stirrup bar; ParametrizationConcreteSection back-computes the stirrup diameter
    ''' from it, and ReadFromXML may replace it with the table area of bartypeTrans.
    ''' </summary>
    Public Atrans As Single
    Public Strans As Single
    ''' <summary>
    ''' Private and absent from the XML, so after ReadFromXML it still holds the constructor's name,
    ''' and that name drives the table lookup at the end of the read.
    ''' </summary>
    Private bartypeTrans As String
    Public Nstirrups As Integer
    ''' <summary>
    ''' Ieq and Aeq are caches that each call overwrites: getIz writes Ieq as well as getI, and
    ''' getAbearing writes Aeq as well as getA, so each holds whichever ran last.
    ''' </summary>
    Public Ieq As Single
    Public Aeq As Single
    Public ConcreteId As Integer
    Public SteelRebarId As Integer
    Public ShearSpace As Single '' is the spacing of shear reinforcement in longituinal direction 
    ''' <summary>
    ''' Derived analysis input rebuilt from the fields; SectionConcreteCopy backs the 90-degree
    ''' state, and both SectionState fields stay Nothing until
    ''' ParametrizationConcreteDetailedSection runs.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend DetailedSection As SectionAnalysis.SectionState
    Friend SectionConcreteCopy As SectionModule.ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    Public hasUserDefinedReinforcement As Boolean
    ''' <summary>
    ''' Read only while hasUserDefinedReinforcement is True; the list can still hold layers when the
    ''' flag is False.
    ''' </summary>
    Public UserRebars As New List(Of SectionModule.ReinforcementLayer)
    Public hasSteelBeams As Boolean
    ''' <summary>
    ''' Read only while hasSteelBeams is True, except in getMass's loop bounds and GenerateSection's
    ''' id increment, which use the list count.
    ''' </summary>
    Public PositionedBeams As New List(Of SectionModule.PositionedSteelBeam)
    Public GraphicsRec As New HelixPile.GraphicsConcreteRec
    Public GraphicsRecSide As New HelixPile.GraphicsConcreteRecSide
    Public PrestressParams As New SectionModule.PrestressParameters
    ''' <summary>
    ''' Sizes matching the 3D helpers: 12 floats for four xyz vertices, 4 face indices, 16 side
    ''' indices for four quads, and 8 wire and 8 side-wire indices.
    ''' </summary>
    Public numVertex As Integer = 12
    Public numIndices As Integer = 4
    Public numSideNdices As Integer = 16
    Public numWireIndices As Integer = 8
    Public numWireSideIndices As Integer = 8

    ''' <summary>
    ''' Defaults to a 17 by 19 section with four top and four bottom bars from CountryLookup.Rebars
    ''' entry 3, stirrups from entry 1 and no side bars, then builds SectionConcreteSection so the
    ''' derived section exists from the start. CountryLookup.Rebars must therefore hold at least
    ''' four entries.
    ''' </summary>
    Public Sub New(ByVal sectionName)


        Name = sectionName
        ConcreteId = 0

        SteelRebarId = 0

        W = 17
        H = 19
        hcH = 1
        hcW = 1

        NlongTop = 4
        NlongBottom = 4

        NlongLeft = 0
        NlongRight = 0

        DlongTop = CountryLookup.Rebars(3).Diameter
        DlongBottom = CountryLookup.Rebars(3).Diameter

        DlongRight = 0
        DlongLeft = 0

        RebarNameTop = CountryLookup.Rebars(3).Name
        RebarNameBottom = CountryLookup.Rebars(3).Name
        bartypeTrans = CountryLookup.Rebars(1).Name
        Atrans = CountryLookup.Rebars(1).SteelArea
        Strans = 14
        Nstirrups = 1
        ShearSpace = 4
        ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Clamps only the upper end: an index past the project's material arrays falls back to the
    ''' last entry, while a negative index is left unchanged.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        SteelRebarId = Math.Min(SteelRebarId, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, CountryLookup.Project3D.Concrete.GetUpperBound(0))
    End Function
    ''' <summary>
    ''' Modulus of the selected concrete; getI, getIz and getA use the same value as the reference
    ''' when scaling steel shapes by Ead/Es.
    ''' </summary>
    Public Overrides Function getE()
        getE = CountryLookup.Concrete(ConcreteId).E

    End Function
    ''' <summary>
    ''' Gross concrete inertia W*H^3/12, plus for each steel shape its inertia about the rotated
    ''' axis from (Ix+Iy)/2+(Ix-Iy)/2*cos 2β and the parallel-axis term A*CentroidY^2, all scaled by
    ''' Ead/Es. E.g. W=17 and H=19 give 17*6859/12 ≈ 9716.9 before any steel is added. The optional
    ''' arguments do not enter the result.
    ''' </summary>
    Public Overrides Function getI(Optional scale As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)


        Ieq = W * H ^ 3 / 12

        If hasSteelBeams = True Then
            Dim Es As Single = CountryLookup.Concrete(ConcreteId).E

            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                Dim Ead As Single = PositionedBeams(i - 1).SteelSection.E
                Dim Ix As Single = PositionedBeams(i - 1).SteelSection.Ixx
                Dim Iy As Single = PositionedBeams(i - 1).SteelSection.Iyy
                ' Rotation is in degrees, converted with 3.14 as pi: 90 degrees gives β ≈ 1.57 and
                ' cos 2β ≈ -1, which swaps Ix for Iy.
                Dim β As Single = PositionedBeams(i - 1).SteelSection.Rotation / 360 * 3.14 * 2
                Dim A As Single = PositionedBeams(i - 1).SteelSection.A
                ' Interior and exterior shapes are both counted here, unlike in getA, which skips
                ' interior ones.
                Ieq = Ieq + Ead / Es * ((Ix + Iy) / 2 + (Ix - Iy) / 2 * Math.Cos(2 * β) + A * PositionedBeams(i - 1).CentroidY ^ 2)
            Next
        End If

        Return Ieq
    End Function
    ''' <summary>
    ''' Same scheme about the other axis, starting from W^3*H/12; it also overwrites Ieq, so after
    ''' getElasticSection Ieq holds this value rather than getI's.
    ''' </summary>
    Public Function getIz(Optional scale As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)


        Ieq = W ^ 3 * H / 12

        If hasSteelBeams = True Then
            Dim Es As Single = CountryLookup.Concrete(ConcreteId).E

            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                Dim Ead As Single = PositionedBeams(i - 1).SteelSection.E
                Dim Ix As Single = PositionedBeams(i - 1).SteelSection.Ixx
                Dim Iy As Single = PositionedBeams(i - 1).SteelSection.Iyy
                Dim β As Single = 90 + PositionedBeams(i - 1).SteelSection.Rotation / 360 * 3.14 * 2
                Dim A As Single = PositionedBeams(i - 1).SteelSection.A
                Ieq = Ieq + Ead / Es * ((Ix + Iy) / 2 + (Ix - Iy) / 2 * Math.Cos(2 * β) + A * PositionedBeams(i - 1).CentroidY ^ 2)
            Next
        End If

        Return Ieq
    End Function


    ''' <summary>
    ''' Always 0 for this section.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef flag As Object = False, Optional ByRef index As Object = 0, Optional ByRef mode As Object = 0)
        getOmega = 0

    End Function

    ''' <summary>
    ''' W*H plus Ead/Es times the area of each shape whose IsInterior is False; interior shapes add
    ''' nothing. With no shapes, 17 by 19 gives 323.
    ''' </summary>
    Public Overrides Function getA(Optional flag As Boolean = False, Optional scale As Single = 1, Optional index As Integer = 0, Optional flag2 As Boolean = False)


        Aeq = W * H

        If hasSteelBeams = True Then
            Dim Es As Single = CountryLookup.Concrete(ConcreteId).E

            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                If PositionedBeams(i - 1).IsInterior = False Then
                    Dim Ead As Single = PositionedBeams(i - 1).SteelSection.E
                    Aeq = Aeq + Ead / Es * PositionedBeams(i - 1).SteelSection.A
                End If

            Next
        End If

        Return Aeq
    End Function
    ''' <summary>
    ''' Like getA, but exterior steel areas are added unscaled, giving the gross footprint.
    ''' </summary>
    Public Overrides Function getAbearing(Optional flag As Boolean = False, Optional scale As Single = 1, Optional index As Integer = 0, Optional flag2 As Boolean = False)

        Aeq = W * H

        If hasSteelBeams = True Then
            Dim Es As Single = CountryLookup.Concrete(ConcreteId).E

            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                If PositionedBeams(i - 1).IsInterior = False Then
                    Aeq = Aeq + PositionedBeams(i - 1).SteelSection.A
                End If

            Next
        End If
        Return Aeq
    End Function
    ''' <summary>
    ''' Always 0 for this section.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional flag As Boolean = False)
        getAbearingSoil = 0
    End Function
    ''' <summary>
    ''' Builds a new ElasticSection from this section's values, each times a caller factor: area and
    ''' mass by A, modulus by E, both inertias by B, and both widths by RhoInMudLine. getIz runs
    ''' after getI, so Ieq ends up holding the Iz value.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal phi As Object, ByVal A As Object, ByVal RhoInMudLine As Object, ByVal E As Object, ByVal B As Object, Optional ByVal I As Object = False, Optional ByRef output_X As Object = 0, Optional ByRef Force As Object = 1)

        Dim elastic As New HelixPile.ElasticSection
        elastic.inputElastic(phi, A * getA(False, 1, 0, False), E * getE, B * getI(1, 0, False), B * getIz(1, 0, False), A * getMass, RhoInMudLine * getD(1, 0, False), RhoInMudLine * getDside(1, 0, False))
        Return elastic
    End Function
    ''' <summary>
    ''' Per unit length, the volume equals the equivalent area from getA.
    ''' </summary>
    Public Function getVolume(ByRef phi As Object)

        getVolume = getA(False, 1, 0, False)

    End Function
    Public Overrides Function getD(Optional scale As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)
        Dim d As Single = W
        If hasSteelBeams = True Then
            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                If PositionedBeams(i - 1).IsInterior = False = True Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        d = Math.Max(d, PositionedBeams(i - 1).SteelSection.D)
                    End If
                End If
            Next
        End If

        getD = d
    End Function
    ''' <summary>
    ''' Same rule as getD, but starting from H.
    ''' </summary>
    Public Overrides Function getDside(Optional scale As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)
        Dim d As Single = H
        If hasSteelBeams = True Then
            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                If PositionedBeams(i - 1).IsInterior = False = True Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then

                        d = Math.Max(d, PositionedBeams(i - 1).SteelSection.D)
                    End If
                End If

            Next
        End If

        getDside = d
    End Function

    ''' <summary>
    ''' Starts at 2W+2H and is replaced by an exterior non-Type-0 shape's perimeter only when that
    ''' is larger, so the result is a maximum, not a sum; 17 by 19 gives 72.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional scale As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)
        Dim d As Single = 2 * W + 2 * H
        If hasSteelBeams = True Then
            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                If PositionedBeams(i - 1).IsInterior = False = True Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        d = Math.Max(d, SteelBeamHelpers.steelBeamPerimeter(PositionedBeams(i - 1).SteelSection))
                    End If
                End If
            Next
        End If

        getPerimeter = d
    End Function
    ''' <summary>
    ''' Returns 1 at the first exterior shape of any Type, otherwise 0.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If hasSteelBeams = True Then
            For i As Integer = 1 To PositionedBeams.Count ' for each steel beam
                If PositionedBeams(i - 1).IsInterior = False = True Then
                    getExternalMaterial = 1
                    Exit Function
                End If
            Next
        End If
        getExternalMaterial = 0
    End Function

    ''' <summary>
    ''' The clone is built through the constructor, so it starts from the defaults, and every field
    ''' is then overwritten; bar layers and steel shapes are copied through the helper copy
    ''' functions, and the clone's derived section is rebuilt last. DetailedSection and
    ''' DetailedSectionYY are not carried over, so the clone needs
    ''' ParametrizationConcreteDetailedSection before GetChecks.
    ''' </summary>
    Public Overridable Function cloneMe()
        Dim temp As New ReinforcedConcreteSection3(Name)

        temp.SectionType = SectionType
        temp.W = W
        temp.hcW = hcW
        temp.H = H
        temp.hcH = hcH
        temp.hcClear = hcClear
        temp.ClearanceType = ClearanceType

        temp.NlongTop = NlongTop
        temp.NlongBottom = NlongBottom

        temp.NlongRight = NlongRight
        temp.NlongLeft = NlongLeft

        temp.DlongTop = DlongTop
        temp.DlongBottom = DlongBottom

        temp.DlongRight = DlongRight
        temp.DlongLeft = DlongLeft

        temp.Atrans = Atrans
        temp.Strans = Strans
        temp.ShearSpace = ShearSpace
        temp.Nstirrups = Nstirrups
        temp.Ieq = Ieq
        temp.Aeq = Aeq

        temp.ConcreteId = ConcreteId
        temp.SteelRebarId = SteelRebarId

        temp.RebarNameTop = RebarNameTop
        temp.RebarNameBottom = RebarNameBottom
        temp.bartypeTrans = bartypeTrans

        temp.hasUserDefinedReinforcement = hasUserDefinedReinforcement

        ' Lists are copied only when their flag is set, so the clone of a section with a flag off
        ' starts with an empty list.
        If hasUserDefinedReinforcement = True Then
            For i = 1 To UserRebars.Count
                temp.UserRebars.Add(SectionModule.copyReinforcmentLayer(UserRebars(i - 1)))
            Next
        End If

        temp.hasSteelBeams = hasSteelBeams

        If hasSteelBeams = True Then
            For i = 1 To PositionedBeams.Count

                temp.PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeams(i - 1)))

            Next
        End If
        ' As elsewhere in this class, Copy fills its argument from this instance; it runs before
        ' the rebuild so the clone's derived section receives the prestress data.
        PrestressParams.Copy(temp.PrestressParams)
        temp.ParametrizationConcreteSection()
        Return temp

    End Function

    ''' <summary>
    ''' GraphicsRec is redefined and refilled on every call, so the drawing follows the current
    ''' fields even when SectionConcreteSection has not been rebuilt.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef Display As PictureBox, ByRef graph As Graphics, Optional ByVal i As Single = 1, Optional ByVal flag As Integer = 0, Optional ByVal loading As Boolean = False)
        GraphicsRec.define(Display, Display.BackColor, False, 0)
        GraphicsRec.inputDrawdata(W, H, hcW, hcH, DlongTop, DlongBottom, DlongLeft, DlongRight, NlongTop, NlongBottom, NlongLeft, NlongRight, Nstirrups, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, UserRebars, PrestressParams)
        GraphicsRec.rendering(graph)

    End Sub
    ''' <summary>
    ''' The side length is H scaled by CountryLookup.GeneralInfo.x, the same factor SectionVertices
    ''' applies.
    ''' </summary>
    Public Overrides Sub DrawSide(ByRef Display As PictureBox, ByRef graph As Graphics, ByRef bufferedGraphics As BufferedGraphics, ByVal xD As Single, ByVal yD As Single, ByVal xD2 As Single, ByVal sH As Single, ByVal R As Single, ByVal i As Single, Optional ByVal loading As Boolean = False, Optional ByVal mode As Integer = 0)

        GraphicsRecSide.define(Display, Display.BackColor, True, bufferedGraphics)
        GraphicsRecSide.inputDrawdata(H * CountryLookup.GeneralInfo.x, xD, yD, i, xD2, sH, R)
        GraphicsRecSide.Draw()

    End Sub

    ''' <summary>
    ''' Writes one Section element with the given ID attribute, and records the project unit system
    ''' beside the raw values. Numbers and Booleans become text through VB's implicit conversion to
    ''' String. User layers and steel shapes are written only when their flags are set, and
    ''' prestress comes last.
    ''' </summary>
    Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
        x.WriteStartElement("Section")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("Type", SectionType)

        x.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)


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
            For i As Integer = 1 To UserRebars.Count
                SteelBeamHelpers.WriteReinforcementLayerXML(x, ID, UserRebars(i - 1))
            Next
        End If

        x.WriteElementString("hasSteelBeams", hasSteelBeams)
        If hasSteelBeams = True Then

            For i As Integer = 1 To PositionedBeams.Count

                SteelBeamHelpers.WritePositionedSteelBeamXML(PositionedBeams(i - 1), x, ID)
            Next
        End If
        PrestressParams.WriteXML(x, "Prestress")
        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Assigns each child's text by local name through VB's implicit conversion; elements without a
    ''' case, such as Type and UnitSystem, are skipped, so no unit conversion happens here.
    ''' SteelBeams and UserReinforcement elements append to lists that are not cleared first, so
    ''' reading into a section that already has entries adds to them.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        For Each x As Xml.XmlNode In xL.ChildNodes

            Select Case x.LocalName


                Case "Name"
                    Name = x.InnerText
                Case "H"
                    H = x.InnerText

                Case "hcH"
                    hcH = x.InnerText
                Case "W"
                    W = x.InnerText

                Case "hcW"
                    hcW = x.InnerText


                Case "NlongTop"
                    NlongTop = x.InnerText

                Case "NlongBottom"
                    NlongBottom = x.InnerText

                Case "NlongLeft"
                    NlongLeft = x.InnerText

                Case "NlongRight"
                    NlongRight = x.InnerText

                Case "DlongTop"
                    DlongTop = x.InnerText

                Case "DlongBottom"
                    DlongBottom = x.InnerText

                Case "DlongLeft"
                    DlongLeft = x.InnerText

                Case "DlongRight"
                    DlongRight = x.InnerText

                Case "Nstirrups"
                    Nstirrups = x.InnerText

                Case "Atrans"
                    Atrans = x.InnerText

                Case "Strans"
                    Strans = x.InnerText

                Case "Ieq"
                    Ieq = x.InnerText

                Case "Aeq"
                    Aeq = x.InnerText

                Case "ConcreteId"
                    ConcreteId = x.InnerText

                Case "SteelRebarId"
                    SteelRebarId = x.InnerText
                Case "ShearSpace"
                    ShearSpace = x.InnerText


                Case "hasSteelBeams"
                    hasSteelBeams = x.InnerText

                Case "SteelBeams"
                    PositionedBeams.Add(New SectionModule.PositionedSteelBeam)
                    SteelBeamHelpers.ReadPositionedSteelBeamXML(PositionedBeams(PositionedBeams.Count - 1), x)


                Case "hasUserDefinedReinforcement"
                    hasUserDefinedReinforcement = x.InnerText

                Case "UserReinforcement"
                    UserRebars.Add(New SectionModule.ReinforcementLayer)
                    SteelBeamHelpers.ReadReinforcementLayerXML(x, UserRebars(UserRebars.Count - 1))

                Case "Prestress"
                    PrestressParams.ReadXML(x.ChildNodes)
            End Select

        Next

        ' If the table area for bartypeTrans is positive and differs from Atrans, that table area
        ' replaces Atrans. Because bartypeTrans is not read from XML, the lookup uses the
        ' constructor's stirrup name.
        Dim tableArea As Double = (SlabDesign.RebarFrom(CountryLookup.Rebars, bartypeTrans).SteelArea)
        If tableArea > 0 And (tableArea = Atrans) = False Then

            Atrans = tableArea ' Adjust for old bug!

        End If
        ' Rebuilds the derived section from the values just read.
        ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Creates a new ConcreteSection on every call rather than updating the old one. Only one top
    ''' and one bottom RebarGroup are built, both with CentreCoord hcH and Cclear hcClear. User
    ''' layers, steel shapes and prestress follow as copies.
    ''' </summary>
    Sub ParametrizationConcreteSection()
        SectionConcreteSection = New SectionModule.ConcreteSection(0)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = 0
        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.RebarMatIndex = SteelRebarId
        SectionConcreteSection.Height = H
        SectionConcreteSection.FlangeWidth = W
        SectionConcreteSection.WebThickness = W
        ' Upper
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RStop(0).Bar.Diameter = DlongTop
        SectionConcreteSection.RStop(0).Bar.Name = RebarNameTop
        ' Area comes from the diameter with 3.14 as pi, not from the bar table: a diameter of 0.5
        ' gives 0.19625.
        SectionConcreteSection.RStop(0).Bar.SteelArea = DlongTop ^ 2 * 3.14 / 4
        SectionConcreteSection.RStop(0).Position2 = NlongTop
        SectionConcreteSection.RStop(0).CentreCoord = hcH

        ' Lower

        ReDim SectionConcreteSection.RSbot(0)
        SectionConcreteSection.RSbot(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RSbot(0).Bar.Diameter = DlongBottom
        SectionConcreteSection.RSbot(0).Bar.Name = RebarNameBottom
        SectionConcreteSection.RSbot(0).Bar.SteelArea = DlongBottom ^ 2 * 3.14 / 4
        SectionConcreteSection.RSbot(0).Position2 = NlongBottom
        SectionConcreteSection.RSbot(0).CentreCoord = hcH

        SectionConcreteSection.ShearSpacingVertical = ShearSpace

        SectionConcreteSection.RSbot(0).Cclear = hcClear
        SectionConcreteSection.RStop(0).Cclear = hcClear
        SectionConcreteSection.ClearanceType = ClearanceType

        ' stirrup

        SectionConcreteSection.ShearRebar.SteelArea = Atrans
        SectionConcreteSection.ShearRebar.Name = bartypeTrans
        ' Inverse of the area formula: Atrans 0.785 gives a diameter of 1.0.
        SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(4 * Atrans / 3.14)

        SectionConcreteSection.N_stirrup_legs = Nstirrups

        SectionConcreteSection.UseUserRebars = hasUserDefinedReinforcement

        If hasUserDefinedReinforcement = True Then
            ' Layers are appended only when the new ConcreteSection already holds a list; when its
            ' list is Nothing, none are transferred.
            If SectionConcreteSection.UserRebars Is Nothing = False Then
                For i As Integer = 1 To UserRebars.Count
                    SectionConcreteSection.UserRebars.Add(SectionModule.copyReinforcmentLayer(UserRebars(i - 1)))
                Next
            End If
        End If

        SectionConcreteSection.HasSteelBeams = hasSteelBeams
        If hasSteelBeams = True Then

            For i = 1 To PositionedBeams.Count

                SectionConcreteSection.SteelBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeams(i - 1)))

            Next
        End If
        PrestressParams.Copy(SectionConcreteSection.Prestress)
    End Sub
    ''' <summary>
    ''' Reverse mapping from a ConcreteSection: W comes from FlangeWidth only, and WebThickness is
    ''' not read. Both lists are cleared and refilled with copies, prestress is copied back, and
    ''' SectionB is copied into SectionConcreteSection.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef SectionB As SectionModule.ConcreteSection)
        H = SectionB.Height
        W = SectionB.FlangeWidth
        Name = SectionB.Name

        DlongTop = SectionB.RStop(0).Bar.Diameter
        RebarNameTop = SectionB.RStop(0).Bar.Name
        ' Replaces the diameter read two lines above with one derived from SteelArea: an area of
        ' 0.785 yields 1.0 whatever Bar.Diameter held.
        DlongTop = Math.Sqrt(4 * SectionB.RStop(0).Bar.SteelArea / 3.14)
        NlongTop = SectionB.RStop(0).Position2

        hcH = SectionB.RStop(0).CentreCoord

        DlongBottom = SectionB.RSbot(0).Bar.Diameter
        RebarNameBottom = SectionB.RSbot(0).Bar.Name
        DlongBottom = Math.Sqrt(4 * SectionB.RSbot(0).Bar.SteelArea / 3.14)
        NlongBottom = SectionB.RSbot(0).Position2

        ' hcW takes the bottom group's CentreCoord and hcH the top group's, while
        ' ParametrizationConcreteSection writes hcH to both groups.
        hcW = SectionB.RSbot(0).CentreCoord

        Atrans = SectionB.ShearRebar.SteelArea
        bartypeTrans = SectionB.ShearRebar.Name

        Nstirrups = SectionB.N_stirrup_legs

        ConcreteId = SectionB.ConcMatIndex
        SteelRebarId = SectionB.RebarMatIndex
        ShearSpace = SectionB.ShearSpacingVertical
        hcClear = SectionB.RStop(0).Cclear
        ClearanceType = SectionB.ClearanceType


        ' When called from ModifyUnits, SectionB and SectionConcreteSection are the same object.
        SectionB.Copy(SectionConcreteSection)

        ' Clearing before refilling keeps repeated calls from piling up layers.
        UserRebars.Clear()


        hasUserDefinedReinforcement = SectionB.UseUserRebars

        If hasUserDefinedReinforcement = True AndAlso SectionB.UserRebars Is Nothing = False Then
            For i = 1 To SectionB.UserRebars.Count

                UserRebars.Add(SectionModule.copyReinforcmentLayer(SectionB.UserRebars(i - 1)))

            Next
        End If

        PositionedBeams.Clear()

        hasSteelBeams = SectionB.HasSteelBeams

        If hasSteelBeams = True AndAlso SectionB.SteelBeams Is Nothing = False Then
            For i = 1 To SectionB.SteelBeams.Count

                PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(SectionB.SteelBeams(i - 1)))

            Next
        End If
        SectionB.Prestress.Copy(PrestressParams)
    End Sub
    ''' <summary>
    ''' Sets up a square D by D section with cover aD on both axes and NlongTop bars of diameter sD
    ''' on both top and bottom. Stirrups come from CountryLookup.Rebars entry 1 with two legs, and
    ''' steel shapes are switched off. The parameter NlongTop hides the field, hence Me. The derived
    ''' section is not rebuilt here.
    ''' </summary>
    Friend Sub WizardInput(ByVal D, ByVal aD, ByVal sD, ByVal NlongTop, ByVal bartype, ByVal Conc, ByVal Steel)
        W = D
        H = D

        hcH = aD
        hcW = aD


        DlongTop = (sD)
        DlongBottom = (sD)


        Me.NlongTop = NlongTop
        Me.NlongBottom = NlongTop

        Me.RebarNameTop = bartype
        Me.RebarNameBottom = bartype

        Atrans = CountryLookup.Rebars(1).SteelArea
        bartypeTrans = CountryLookup.Rebars(1).Name
        ConcreteId = Conc
        SteelRebarId = Steel

        ' With zero bars per face, a single user layer of one bar at (0,0) is used instead; sD=1
        ' gives a bar area of 0.785.
        If NlongTop = 0 Then
            hasUserDefinedReinforcement = True

            UserRebars.Clear()

            Dim temp As New SectionModule.ReinforcementLayer

            temp.X1 = 0
            temp.Y1 = 0
            temp.nBars = 1

            temp.Bar.Diameter = sD
            temp.Bar.Name = bartype
            temp.Bar.SteelArea = 3.14 * sD ^ 2 / 4
            UserRebars.Add(temp)

        Else
            hasUserDefinedReinforcement = False
        End If
        Nstirrups = 2

        hasSteelBeams = False
    End Sub
    ''' <summary>
    ''' Builds two detailed states from SectionConcreteSection, one at 0 degrees and one at 90
    ''' degrees. Each first takes material strengths from the project and design values from the
    ''' material code at codeIndex, then generates its envelope with the same phi.
    ''' SectionConcreteSection must reflect the current fields, and GetChecks and GetChecksYY depend
    ''' on this having run.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ByVal codeIndex)
        DetailedSection = New SectionAnalysis.SectionState
        Dim phi As Double
        phi = CodeSettings.CodeSetting.Return_PHI_MAT(False, False)
        SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        SectionConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(codeIndex))
        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0, False, False, False, 0, False, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        DetailedSection.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, SectionConcreteSection, SlabDesign.MaterialCodes(codeIndex), phi, CountryLookup.Project3D.GeneralInfo, False, False, 0)
        ' The 90-degree state gets its own ConcreteSection object instead of sharing
        ' SectionConcreteSection.
        SectionConcreteCopy = New SectionModule.ConcreteSection(1)
        SectionConcreteSection.Copy(SectionConcreteCopy)
        SectionConcreteCopy.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        SectionConcreteCopy.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(codeIndex))
        DetailedSectionYY = New SectionAnalysis.SectionState
        DetailedSectionYY.SetFromConcreteSection(SectionConcreteCopy, 90, False, False, False, 0, False, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        DetailedSectionYY.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, SectionConcreteCopy, SlabDesign.MaterialCodes(codeIndex), phi, CountryLookup.Project3D.GeneralInfo, False, True, 90)
    End Sub
    ''' <summary>
    ''' Runs the combined strength checks of the 0-degree state for one force set at x and returns a
    ''' one-element results array.
    ''' </summary>
    Public Function GetChecks(ByVal ForcesONE, ByVal x)
        Dim ChecksONE(0) As SlabDesign.ConcreteCheckResults
        DetailedSection.Calculate_CombinedSTRChecks(ForcesONE, ChecksONE, x, False)
        GetChecks = ChecksONE
    End Function
    ''' <summary>
    ''' Same as GetChecks, but for the 90-degree state.
    ''' </summary>
    Public Function GetChecksYY(ByVal ForcesONE, ByVal x)
        Dim ChecksONE(0) As SlabDesign.ConcreteCheckResults
        DetailedSectionYY.Calculate_CombinedSTRChecks(ForcesONE, ChecksONE, x, False)
        GetChecksYY = ChecksONE
    End Function

    ''' <summary>
    ''' Material strengths are refreshed first, and the derived object itself is returned, so
    ''' changes the caller makes to it reach this section.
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
    ''' Converts the derived section and then copies it back into the fields, so any field edits not
    ''' yet pushed into SectionConcreteSection are replaced by its converted values.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(SectionConcreteSection)
    End Sub
    ''' <summary>
    ''' Modes 0 and 2 return fixed words, mode 1 picks one of two words depending on the steel
    ''' shapes, and mode 3 gives the dimensions plus the reinforcement percent when it is positive.
    ''' Any other mode returns Nothing.
    ''' </summary>
    Public Function quickSummary(ByVal mode As Integer)

        Select Case mode
            Case 0
                Return "Square"

            Case 1

                If hasSteelBeams = True And PositionedBeams.Count > 0 Then
                    Dim temp As String = ""
                    For i As Integer = 1 To PositionedBeams.Count
                        temp += "," & PositionedBeams(i - 1).SteelSection.DES
                    Next

                    Return "SquareI"
                Else
                    Return "Square"
                End If
            Case 2
                Return "Rectangular"
            Case 3


                ' With W=17, H=19 and unit label u this gives "LSection17u 19u", followed by "
                ' Reinf1.25 %" when the percent is 1.25.
                Dim Temp As String = "LSection" & W & CountryLookup.GeneralInfo.d & " " & H & CountryLookup.GeneralInfo.d
                If SectionConcreteSection Is Nothing = False Then
                    Dim reinf As Double = SectionConcreteSection.ReturnReinforcementPercent
                    If reinf > 0.0 Then

                        Temp += " " & "Reinf" & Math.Round(reinf, 2) & " %"

                    End If
                End If
                Return Temp


        End Select

    End Function
    ''' <summary>
    ''' Returns a 3 by 2 table whose rows pair a key with a value for shape, dimensions and
    ''' reinforcement.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal prn As Boolean = False, Optional ByRef Area As Single = Nothing, Optional ByRef Inertia As Single = Nothing)

        Dim data(2, 1) As String

        data(0, 0) = "Rectangular"

        If hasSteelBeams = True And PositionedBeams.Count > 0 Then
            Dim temp As String = ""
            For i As Integer = 1 To PositionedBeams.Count
                temp += ", " & PositionedBeams(i - 1).SteelSection.DES
            Next

            data(0, 1) = "SquareI" & temp
        Else
            data(0, 1) = "Square"
        End If

        data(1, 0) = "RectangularThinWalled"
        data(1, 1) = "LSection" & W & CountryLookup.GeneralInfo.d & " " & H & CountryLookup.GeneralInfo.d


        data(2, 0) = "ReinfName"

        ' The bar summary appears only when hasUserDefinedReinforcement is True, e.g. "Bars:
        ' 4p<top name>-4p<bottom name>"; otherwise the value is "default".
        If hasUserDefinedReinforcement Then
            data(2, 1) = "Bars: " & NlongTop & "p" & RebarNameTop & "-" & NlongBottom & "p" & RebarNameBottom

        Else
            data(2, 1) = "default"
        End If

        If SectionConcreteSection Is Nothing = False Then
            Dim reinf As Double = SectionConcreteSection.ReturnReinforcementPercent
            If reinf > 0.0 Then

                data(2, 1) &= ", " & GeometryHelpers.ConfigTextSixteen & " " & "Reinf" & Math.Round(reinf, 2) & " %"

            End If
        End If
        getSectionDescription = data
    End Function
    ''' <summary>
    ''' Packs one outline into a SectionGraphicsStorage: the same four rotated corners feed both
    ''' faces and wireframe, all indices are shifted by indexOffset, and side quads to the previous
    ''' outline are added only when drawSides is set.
    ''' </summary>
    Public Function DrawSection3D(ByVal x, ByVal y, ByVal z, ByVal indexOffset, ByVal drawSides, ByVal angle1, ByVal angle2, ByVal angle3, ByVal unusedArg, Optional ByVal colorMode = 0)
        Dim sectionGraph As New HelixPile.SectionGraphicsStorage
        sectionGraph.Sectionvertices = SectionVertices(x, y, z, angle1, angle2, angle3)

        ' Computed a second time, so the face and wire vertex arrays are separate objects.
        sectionGraph.Wirevertices = SectionVertices(x, y, z, angle1, angle2, angle3)
        sectionGraph.Sectionindices = SectionIndices(indexOffset)

        sectionGraph.Sectioncolors = SectionColors(colorMode)

        sectionGraph.Wireindices = WireIndices(indexOffset)
        sectionGraph.Wirecolors = WireColors()
        If drawSides Then
            sectionGraph.SideIndices = SideIndices(indexOffset)
            sectionGraph.WireSideIndices = WireSideIndices(indexOffset)
        End If

        sectionGraph.renderingstyle = 0
        Return sectionGraph
    End Function

    ''' <summary>
    ''' Returns the four corners of an H by W rectangle, scaled by CountryLookup.GeneralInfo.x,
    ''' centred on (x, y) in the plane z and listed around the outline; each corner is then rotated
    ''' about that centre. H runs along x and W along y: x=y=0 with scaled H=2 and W=4 gives
    ''' (-1,-2), (1,-2), (1,2), (-1,2).
    ''' </summary>
    Public Function SectionVertices(ByVal x, ByVal y, ByVal z, Optional ByVal angle1 = 0, Optional ByVal angle2 = 0, Optional ByVal angle3 = 0)



        Dim W = Me.W * CountryLookup.GeneralInfo.x
        Dim H = Me.H * CountryLookup.GeneralInfo.x
        Dim vertices(11) As Single 'number of elements Me.numVertex-1
        vertices(0) = (x - H / 2.0F)
        vertices(1) = (y - W / 2.0F)
        vertices(2) = (z)

        vertices(3) = (x + H / 2.0F)
        vertices(4) = (y - W / 2.0F)
        vertices(5) = (z)

        vertices(6) = (x + H / 2.0F)
        vertices(7) = (y + W / 2.0F)
        vertices(8) = (z)

        vertices(9) = (x - H / 2.0F)
        vertices(10) = (y + W / 2.0F)
        vertices(11) = (z)

        ' vertices.Count/3 is 4, and 3*(i-1) points at the start of each xyz triple.
        For i As Double = 1 To vertices.Count / 3
            rotatePoint(vertices(3 * (i - 1)), vertices(3 * (i - 1) + 1), vertices(3 * (i - 1) + 2), x, y, z, angle1, angle2, angle3)
        Next

        Return vertices
    End Function
    ''' <summary>
    ''' One quad over the four corners in order, shifted by offset.
    ''' </summary>
    Public Function SectionIndices(ByVal offset)
        Dim indices(3) As Integer
        indices(0) = offset + 0
        indices(1) = offset + 1
        indices(2) = offset + 2

        indices(3) = offset + 3
        Return indices
    End Function
    ''' <summary>
    ''' One RGB triple per corner; mode 0 sets all three components equal, varying with the corner
    ''' number, while other modes set only the first component.
    ''' </summary>
    Public Function SectionColors(ByVal colorMode)
        Dim temp(11) As Single
        If colorMode = 0 Then
            For j As Integer = 1 To 4
                temp((3 * j) - 3) = 1637 + Math.Sin(j * 3.14 / 4) * 618 ' Contains the color information for the shape. 
                temp((3 * j) - 2) = 1637 + Math.Sin(j * 3.14 / 4) * 618 ' Contains the color information for the shape. 
                temp((3 * j) - 1) = 1637 + Math.Sin(j * 3.14 / 4) * 618 ' Contains the color information for the shape. 
            Next
        Else
            For j As Integer = 1 To 4
                temp((3 * j) - 3) = 2.0F - Math.Cos(j * 2 * 3.14 / 450) * 69 ' Contains the color information for the shape. 
                temp((3 * j) - 2) = 0 ' Contains the color information for the shape. 
                temp((3 * j) - 1) = 0 ' Contains the color information for the shape. 
            Next
        End If
        Return temp
    End Function
    ''' <summary>
    ''' Four quads, each joining one edge of this outline to the matching edge of the outline four
    ''' indices earlier. offset must be at least 4, and the previous outline's vertices must sit
    ''' directly before this one: offset 8 gives the first quad 8, 9, 5, 4.
    ''' </summary>
    Public Function SideIndices(ByVal offset)
        Dim stride As Integer = 4
        Dim indices(15) As Integer
        indices(0) = offset
        indices(1) = offset + 1
        indices(2) = offset + 1 - stride
        indices(3) = offset - stride

        indices(4) = offset + 1
        indices(5) = offset + 2
        indices(6) = offset + 2 - stride
        indices(7) = offset + 1 - stride

        indices(8) = offset + 2
        indices(9) = offset + 3
        indices(10) = offset + 3 - stride
        indices(11) = offset + 2 - stride


        indices(12) = offset + 3
        indices(13) = offset
        indices(14) = offset - stride
        indices(15) = offset + 3 - stride
        Return indices
    End Function

    ''' <summary>
    ''' Index pairs for four segments closing the outline: 0-1, 1-2, 2-3, 3-0.
    ''' </summary>
    Public Function WireIndices(ByVal offset)
        Dim indices(7) As Integer
        indices(0) = offset + 0
        indices(1) = offset + 1
        indices(2) = offset + 1
        indices(3) = offset + 2
        indices(4) = offset + 2
        indices(5) = offset + 3
        indices(6) = offset + 3
        indices(7) = offset + 0
        Return indices
    End Function
    ''' <summary>
    ''' All-black colours, one triple per corner.
    ''' </summary>
    Public Function WireColors()
        Dim temp(11) As Single
        For j As Integer = 1 To 4
            temp((3 * j) - 3) = 0 ' Contains the color information for the shape. 
            temp((3 * j) - 2) = 0 ' Contains the color information for the shape. 
            temp((3 * j) - 1) = 0 ' Contains the color information for the shape. 
        Next
        Return temp
    End Function

    ''' <summary>
    ''' Pairs each corner with the same corner of the previous outline: offset 8 gives 8-4, 9-5,
    ''' 10-6, 11-7.
    ''' </summary>
    Public Function WireSideIndices(ByVal offset)
        Dim stride As Integer = 4
        Dim indices(7) As Integer
        indices(0) = offset
        indices(1) = offset - stride
        indices(2) = offset + 1
        indices(3) = offset + 1 - stride
        indices(4) = offset + 2
        indices(5) = offset + 2 - stride
        indices(6) = offset + 3
        indices(7) = offset + 3 - stride
        Return indices
    End Function
    ''' <summary>
    ''' Rotates the point in place about (cx, cy, cz) by angles in radians: first angle3 about z,
    ''' then angle1 about x, then angle2 about y, skipping any zero angle. The order matters because
    ''' the rotations do not commute.
    ''' </summary>
    Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal cx, ByVal cy, ByVal cz, ByVal angle1, ByVal angle2, ByVal angle3)

        x = x - cx
        y = y - cy
        z = z - cz
        ' The temporaries are Single, so each rotated coordinate passes through single precision.
        Dim t1, t2 As Single
        Dim theta1, theta2, theta3 As Double
        theta1 = angle3
        theta2 = angle1
        theta3 = angle2
        If theta1 <> 0 Then
            t1 = x * Math.Cos(theta1) - y * Math.Sin(theta1)
            t2 = x * Math.Sin(theta1) + y * Math.Cos(theta1)
            x = t1
            y = t2
        End If
        If theta2 <> 0 Then
            t2 = y * Math.Cos(theta2) - z * Math.Sin(theta2)
            t1 = y * Math.Sin(theta2) + z * Math.Cos(theta2)
            z = t1
            y = t2
        End If
        If theta3 <> 0 Then
            t1 = z * Math.Cos(theta3) - x * Math.Sin(theta3)
            t2 = z * Math.Sin(theta3) + x * Math.Cos(theta3)
            x = t2
            z = t1
        End If
        x = x + cx
        y = y + cy
        z = z + cz
    End Sub

    ''' <summary>
    ''' Concrete unit weight times W*H, plus the unit weight of CountryLookup.Steel entry 0 times
    ''' each shape's area, divided by the product of the first design section's Water.Height and
    ''' ProjectInfo.v. Steel is added on top of the full concrete area rather than replacing part of
    ''' it. A zero divisor gives infinity or NaN in Double arithmetic.
    ''' </summary>
    Function getMass()
        Dim mass As Double = W * H * CountryLookup.Concrete(ConcreteId).g
        If hasSteelBeams = True Then
            For i As Integer = 1 To PositionedBeams.Count

                mass += CountryLookup.Steel(0).g * PositionedBeams(i - 1).SteelSection.A

            Next i
        End If
        Return mass / (CountryLookup.Project3D.DesignSections(0).Water.Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
    End Function
    ''' <summary>
    ''' Prints two concrete materials with identical inputs, one rebar steel, one steel per embedded
    ''' shape and a rectangular section. Lengths are scaled by x, areas by x^2, the torsion constant
    ''' by x^4 and stresses by Fy. Both ids are ByRef: sectionId advances by 1 and materialId by 3
    ''' plus the shape count, so materialId 10 with two shapes uses 10 to 14 and returns 15.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)

        Dim Fy As Double
        Dim α3 As Double = CountryLookup.GeneralInfo.x ^ 4
        Dim α2 As Double = CountryLookup.GeneralInfo.x ^ 2
        Dim α1 As Double = CountryLookup.GeneralInfo.x
        ' In unit system 1 the stress factor is 1/x^2, e.g. x=10 gives 0.01; any other system uses
        ' CountryLookup.GeneralInfo.s.
        If CountryLookup.GeneralInfo.UnitSystem = 1 Then
            Fy = 1 / CountryLookup.GeneralInfo.x ^ 2
        Else
            Fy = CountryLookup.GeneralInfo.s
        End If
        Dim stressFactor As Double = Fy

        Dim cover As Single = Me.hcH
        Dim longbars As Single = Me.NlongTop
        Dim longbarsBottom As Single = Me.NlongBottom
        Dim Alongbars As Single = Me.DlongTop ^ 2 * 3.14 / 4
        Dim AlongbarsBottom As Single = Me.DlongBottom ^ 2 * 3.14 / 4


        Dim concreteMaterial As New HelixPile.concPopovic
        concreteMaterial.id = materialId
        concreteMaterial.inputconcrete(CountryLookup.Concrete(ConcreteId).Fc * stressFactor, 0.002, CountryLookup.Concrete(ConcreteId).E * Fy)
        concreteMaterial.printmaterial(concreteMaterial.id)

        Dim concreteMaterialHigherResistance As New HelixPile.concPopovic
        concreteMaterialHigherResistance.id = materialId + 1
        concreteMaterialHigherResistance.inputconcrete(CountryLookup.Concrete(ConcreteId).Fc * stressFactor, 0.002, CountryLookup.Concrete(ConcreteId).E * Fy)
        concreteMaterialHigherResistance.printmaterial(concreteMaterialHigherResistance.id)

        Dim steelmaterial As New HelixPile.steel01
        steelmaterial.id = materialId + 2
        steelmaterial.inputsteel(CountryLookup.RebarSteel(SteelRebarId).Fc * stressFactor, CountryLookup.RebarSteel(SteelRebarId).E * Fy)
        steelmaterial.printmaterial(steelmaterial.id)

        Dim concreteRectangle As New HelixPile.ConcreteRec
        ' Only the top bar count and the top bar area enter the rectangle, with 0 as the fourth
        ' bar input.
        concreteRectangle.inputConcreteRectangular(concreteMaterial.id, concreteMaterialHigherResistance.id, steelmaterial.id, Me.W * α1, Me.H * α1, cover * α1, longbars, 0, Alongbars * α2, CountryLookup.Concrete(ConcreteId).E * Fy)

        If hasSteelBeams = True Then
            For i As Integer = 1 To PositionedBeams.Count
                Dim beam As SteelBeamXml.SteelBeamSection = PositionedBeams(i - 1).SteelSection
                Dim beamMaterial As New HelixPile.steel01
                beamMaterial.id = materialId + 2 + i
                beamMaterial.inputsteel(beam.Fy * stressFactor, beam.E * Fy)
                beamMaterial.printmaterial(beamMaterial.id)
                If beam.Type = 0 Then
                    concreteRectangle.InputIbeam(beamMaterial.id, beam.bf * α1, beam.D * α1, beam.tw * α1, beam.tf * α1, beam.E * Fy, beam.J * α3)
                ElseIf beam.Type = 1 Then
                    concreteRectangle.InputPipe(beamMaterial.id, beam.D * α1, beam.tP * α1, beam.E * Fy)
                ElseIf beam.Type = 2 Then
                    concreteRectangle.InputHS(beamMaterial.id, beam.D * α1, beam.D * α1, beam.tP * α1, beam.E * Fy)
                End If
            Next
        End If

        Dim maxD As Single = Math.Max(Me.H, Me.W) * α1
        Dim minD As Single = Math.Min(Me.H, Me.W) * α1

        ' E/2.4 multiplies the standard rectangle torsion approximation
        ' a*b^3*(1/3-0.21(b/a)(1-b^4/(12a^4))), with 0.33 standing for 1/3; for a square with a=b
        ' the bracket is 0.33-0.1925 = 0.1375.
        Dim Iz As Double = CountryLookup.Concrete(ConcreteId).E * Fy / 2.4 * (maxD * minD ^ 3 * (0.33 - 0.21 * minD / maxD * (1 - minD ^ 4 / 12 / maxD ^ 4)))   '  modification to have a similar results in terms of critical force compared to ETABS

        concreteRectangle.PrintSection(sectionId, Iz)

        ' Stores the id this section was printed with before sectionId advances.
        OpenseesSectionid = sectionId
        sectionId += 1
        materialId += 3 + PositionedBeams.Count

    End Sub
    Public Sub adjustNumVertexes()

    End Sub
End Class
