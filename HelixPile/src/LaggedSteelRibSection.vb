Option Compare Text

''' <summary>
''' Lining section built from one steel beam repeated at spacing Srib, with optional timber lagging
''' held in ConcreteSlab. Its equivalent properties are the beam's area, inertia and weight divided
''' by Srib times the project Span, then scaled by powers of Span. Most methods read the current
''' project through CountryLookup.Project3D, so a project must be loaded before an instance is
''' built.
''' </summary>
Friend Class LaggedSteelRibSection
    Inherits HelixPile.LiningSection
    Public Styp As Double
    Public steelribid As Integer
    Public PositionedBeam As SectionModule.PositionedSteelBeam
    Public Srib As Double
    Public LagPosition As Integer = 3
    Public UnbracedLengthType As Integer = 1
    ''' <summary>
    ''' Values for UnbracedLengthType; the field starts as UnbracedLengthFixed.
    ''' </summary>
    Public Const UnbracedLengthNone As Integer = 0
    Public Const UnbracedLengthFixed As Integer = 1
    Public UnbracedLengthX As Double = (85)
    Public UnbracedLengthY As Double = (15)
    Public HasLagging As Boolean = 0 '1-the pile is filling with wooden lagging 0 if not
    Public ConcreteSlab As New LaggingDesign.TimberLagging("", (85), 1)
    Public UnbracedLengthB As Double = (92)
    ''' <summary>
    ''' Both constructors set the type code and then load default values through
    ''' SetInitialProperties.
    ''' </summary>
    Friend Sub New(ByVal aa As String)
        Type = 16 '`cased pile
        name = aa
        SetInitialProperties()


    End Sub
    Friend Sub New()
        Type = 16 '`cased pile
        name = name
        SetInitialProperties()


    End Sub
    ''' <summary>
    ''' Chooses defaults by unit system: from system 3 upward the lagging thickness and rib spacing
    ''' follow GeneralInfo.Scale, below it fixed values are used. The beam is loaded from the
    ''' database with an empty name into PositionedBeam.SteelSection, and after the branch Styp and
    ''' the equivalent properties are derived, so ConcreteSlab and PositionedBeam must be set by
    ''' then.
    ''' </summary>
    Public Sub SetInitialProperties()
        If CountryLookup.Project3D.GeneralInfo.UnitSystem >= 3 Then 'SI units
            HasLagging = 0
            SteelBeamXml.GetSteelBeamFromDataBaseNew("", PositionedBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, False)
            PositionedBeam.SteelSection.Type = 1

            PositionedBeam.CentroidX = (60)
            PositionedBeam.SteelSection.Rotation = (198)
            ' Thickness is Scale / 92 rounded to 2 decimals, for example Scale 184 gives 2, and
            ' the name joins this thickness with Panel.
            ConcreteSlab.Thickness = Math.Round(CountryLookup.Project3D.GeneralInfo.Scale / (92), 2)
            ConcreteSlab.Name = ConcreteSlab.Thickness & CountryLookup.Project3D.GeneralInfo.Panel & "Lagging"
            Srib = CountryLookup.Project3D.GeneralInfo.Scale
            UnbracedLengthB = (239)

        Else
            SteelBeamXml.GetSteelBeamFromDataBaseNew("", PositionedBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, False)
            PositionedBeam.SteelSection.Type = 1

            PositionedBeam.CentroidX = (11)
            PositionedBeam.SteelSection.Rotation = (198)
            Srib = (325)
            ConcreteSlab.Thickness = (15)
            ConcreteSlab.Name = "15cm Lagging"
            UnbracedLengthB = (92)
        End If
        Styp = Srib
        ' Lagging properties come from the project's general info and the first structural
        ' material entry.
        ConcreteSlab.SetProperties(CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D.StructuralMaterials(1))
        calculateStyp()
        CalculatePropertieS()
    End Sub
    ''' <summary>
    ''' Styp follows Srib by a fixed factor: Srib 2 gives Styp 86.
    ''' </summary>
    Public Sub calculateStyp()
        Styp = (43) * Srib
    End Sub
    Public Function calculateSdesign()
        Return Srib
    End Function
    ''' <summary>
    ''' Copies name, Styp, the beam, Srib, steelribid, HasLagging and a clone of the lagging; the
    ''' remaining fields keep what the parameterless constructor gives them, and that constructor
    ''' runs SetInitialProperties.
    ''' </summary>
    Public Overrides Function copyme()
        Dim osec As New LaggedSteelRibSection With {.name = name, .Styp = Styp}
        osec.PositionedBeam = SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeam)
        osec.Srib = Srib

        osec.steelribid = steelribid
        osec.HasLagging = HasLagging
        osec.ConcreteSlab = ConcreteSlab.Clone

        Return osec
    End Function
    ''' <summary>
    ''' Writes an lsec element with the given ID; ReadFromXML reads the child nodes of such an
    ''' element. Name is written as "Name" and read as "name", which match because Option Compare
    ''' Text makes Select Case compare text without regard to case.
    ''' </summary>
    Public Overrides Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("lsec")
        v.WriteAttributeString("ID", ID)
        v.WriteElementString("Name", name)
        v.WriteElementString("S", Styp)
        v.WriteElementString("ULt", UnbracedLengthType)

        v.WriteElementString("Lux", UnbracedLengthX)
        v.WriteElementString("Luy", UnbracedLengthY)
        v.WriteElementString("Lub", UnbracedLengthB)
        v.WriteElementString("LagPosition", LagPosition)
        v.WriteElementString("steelribid", steelribid)
        v.WriteElementString("Srib", Srib)
        ' The beam goes into a Beam element with ID 1, written by WritePositionedSteelBeamToXML.
        WritePositionedSteelBeamToXML(PositionedBeam, v, 1)

        v.WriteElementString("Lag", HasLagging)
        ' The Lagging element is left out when ConcreteSlab is Nothing, and ReadFromXML then keeps
        ' its current lagging.
        If Not ConcreteSlab Is Nothing Then ConcreteSlab.WriteToXML(v, "Lagging", "")
        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Expects the child nodes of an lsec element; each InnerText is converted implicitly to the
    ''' field's type, so non-numeric text throws, and unknown names are ignored. Afterwards
    ''' calculateStyp recomputes Styp from Srib, replacing the value read from S, and the equivalent
    ''' properties are recalculated from the project.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
        For Each xe As Xml.XmlNode In xl
            Select Case xe.LocalName
                Case "name"
                    name = xe.InnerText
                Case "S"
                    Styp = xe.InnerText
                Case "steelribid"
                    steelribid = xe.InnerText
                Case "Srib"
                    Srib = xe.InnerText
                Case "ULt"
                    UnbracedLengthType = xe.InnerText
                Case "Lux"
                    UnbracedLengthX = xe.InnerText
                Case "Luy"
                    UnbracedLengthY = xe.InnerText
                Case "Lub"
                    UnbracedLengthB = xe.InnerText
                Case "LagPosition"
                    LagPosition = xe.InnerText
                Case "Beam"
                    ' A fresh beam is filled and then replaces the current one; without a Beam
                    ' element the existing beam stays.
                    Dim readBeam As SectionModule.PositionedSteelBeam = Nothing
                    ReadPositionedSteelBeamToXML(readBeam, xe)
                    PositionedBeam = readBeam
                Case "Lag"
                    HasLagging = xe.InnerText
                Case "Lagging"
                    ' The lagging is read into the existing object, so ConcreteSlab must not be
                    ' Nothing when a Lagging element is present.
                    ConcreteSlab.ReadXML(xe.ChildNodes)
            End Select
        Next
        calculateStyp()
        CalculatePropertieS()
    End Sub
    Public Sub WritePositionedSteelBeamToXML(ByRef beam As SectionModule.PositionedSteelBeam, ByRef v As System.Xml.XmlWriter, ByRef n As String)
        v.WriteStartElement("Beam")
        v.WriteAttributeString("ID", n)
        v.WriteElementString("x", beam.CentroidX)
        v.WriteElementString("y", beam.CentroidY)
        v.WriteElementString("Alternative", beam.IsInterior)
        SteelBeamXml.WriteSteelBeamToXML(beam.SteelSection, v, ",", "Name")
        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Fills CentroidX, CentroidY and IsInterior from x, y and Alternative and hands a BM element
    ''' to ReadSteelBeamFromXML; other children are ignored.
    ''' </summary>
    Public Sub ReadPositionedSteelBeamToXML(ByRef beam As SectionModule.PositionedSteelBeam, ByRef xe As Xml.XmlNode)
        For Each xn As Xml.XmlNode In xe.ChildNodes
            Select Case xn.LocalName
                Case "x"
                    beam.CentroidX = xn.InnerText
                Case "y"
                    beam.CentroidY = xn.InnerText
                Case "Alternative"
                    beam.IsInterior = xn.InnerText
                Case "BM"
                    SteelBeamXml.ReadSteelBeamFromXML(beam.SteelSection, xn)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Lengths across the spacing (Styp, Srib, beam position) scale by U.D and unbraced lengths by
    ''' U.L; the beam position is rounded to U.i decimals when DoRound is set. The equivalent
    ''' properties are then rebuilt with the new project info through CalculatePropertiesConv.
    ''' </summary>
    Friend Overrides Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)
        Styp *= U.D
        UnbracedLengthB *= U.L
        UnbracedLengthX *= U.L
        UnbracedLengthY *= U.L
        ModifyUnits_SteelPositioned(PositionedBeam, U, DoRound)
        Srib *= U.D

        ConcreteSlab.ModifyUnits(U, DoRound)


        CalculatePropertiesConv(U, infoNew, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.Steel)

    End Sub
    Public Sub ModifyUnits_SteelPositioned(ByRef beam As SectionModule.PositionedSteelBeam, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        beam.CentroidX *= U.D
        beam.CentroidY *= U.D
        If DoRound Then
            beam.CentroidX = Math.Round(beam.CentroidX, U.i)
            beam.CentroidY = Math.Round(beam.CentroidY, U.i)

        End If
        SteelBeamXml.ModifyUnits_SteelBeam(beam.SteelSection, U, DoRound)
    End Sub

    'Operations
    Public Sub SetEeq(ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef ss As MaterialRoutines.Material(), ByRef Ucon As UnitConversions.UnitConversion)

        ' steelribid is clamped to at most ss.GetUpperBound(1) and stored back in the field.
        steelribid = Math.Min(ss.GetUpperBound(1), steelribid)
        ElasticModulusEq = ss(steelribid).ElasticModulus
        ' For unit system 0, or when Finish exceeds Revision, the modulus is rescaled by Span and
        ' the method returns early; otherwise it is the material modulus times Ucon.E times Width.
        If infoNew.UnitSystem = 0 Or infoNew.Finish > infoNew.Revision Then
            ElasticModulusEq *= ((9) / (infoNew.Span ^ (11)))
            Return
        End If
        ElasticModulusEq = ss(steelribid).ElasticModulus * Ucon.E * infoNew.Width

    End Sub
    Public Sub CalculatePropertiesConv(ByRef U As UnitConversions.UnitConversion, ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef cc As MaterialRoutines.Material(), ByRef ss As MaterialRoutines.Material())
        ' SetEeq runs first so ElasticModulusEq is current; unlike CalculatePropertieS, this does
        ' not set SectionModulusEq.
        SetEeq(infoNew, ss, U)
        AreaEq = CalculateAConv(infoNew, ss) * (infoNew.Span ^ (11)) 'In true SI - cases meters for stree bar adding.
        InertiaEq = CalculateIConv(infoNew, ss) * (infoNew.Span ^ (15))
        HeightEq = CalculateH() * infoNew.Span
    End Sub
    Public Overrides Sub CalculatePropertieS()
        ' Uses the current project's steel list, Spacing and Span; the modulus is scaled by
        ' Spacing / Span^11.
        steelribid = Math.Min(CountryLookup.Project3D.Steel.GetUpperBound(1), steelribid)
        ElasticModulusEq = CountryLookup.Project3D.Steel(steelribid).ElasticModulus * CountryLookup.Project3D.GeneralInfo.Spacing / (CountryLookup.Project3D.GeneralInfo.Span ^ (11))
        AreaEq = CalculateA(CountryLookup.Project3D.Steel) * (CountryLookup.Project3D.GeneralInfo.Span ^ (11)) 'In true SI - cases meters for stree bar adding.
        InertiaEq = CalculateI(CountryLookup.Project3D.Steel, CountryLookup.Project3D.Concrete) * (CountryLookup.Project3D.GeneralInfo.Span ^ (15))
        HeightEq = CalculateH() * CountryLookup.Project3D.GeneralInfo.Span
        SectionModulusEq = CalculateW(CountryLookup.Project3D.Steel) * (CountryLookup.Project3D.GeneralInfo.Span ^ (11))

    End Sub

    Public Function CalculateH()
        Return (PositionedBeam.SteelSection.D)
    End Function
    ''' <summary>
    ''' Area per unit: beam area over Srib · Span, for example A 12, Srib 3 and Span 2 give 2. A
    ''' steelribid of −1 is reset to 1 as a side effect.
    ''' </summary>
    Public Function CalculateAConv(ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef ss As MaterialRoutines.Material()) 'm2 not cm2 need to change the scale in databases
        If steelribid = -1 Then steelribid = 1
        Return PositionedBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)
    End Function
    Public Function CalculateA(ByRef ss As MaterialRoutines.Material()) 'm2 not cm2 need to change the scale in databases
        If steelribid = -1 Then steelribid = 1
        Return PositionedBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)
    End Function
    ''' <summary>
    ''' Beam area over Srib · Span times the unit weight of steel material steelribid; for example
    ''' an area ratio of 2 and unit weight 10 give 20.
    ''' </summary>
    Public Function CalculateW(ByRef ss As MaterialRoutines.Material()) 'm2 not cm2 need to change the scale in databases
        Dim ww As Double
        If HasLagging Then
            ww = ww
        End If
        If steelribid = -1 Then steelribid = 1
        ww += PositionedBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span) * ss(steelribid).UnitWeight
        Return ww
    End Function

    Public Function CalculateIConv(ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef ss As MaterialRoutines.Material()) 'm2 not cm2 need to change the scale in databases

        Dim II As Double
        II += (PositionedBeam.SteelSection.Ixx / (Srib * infoNew.Span))

        Return II
    End Function
    ''' <summary>
    ''' Inertia per unit: Ixx over Srib · Span; CalculateIConv does the same with infoNew.Span in
    ''' place of the project's Span.
    ''' </summary>
    Public Function CalculateI(ByRef ss As MaterialRoutines.Material(), ByRef cc As MaterialRoutines.Material()) 'm2 not cm2 need to change the scale in databases

        Dim II As Double


        II += PositionedBeam.SteelSection.Ixx / (Srib * CountryLookup.Project3D.GeneralInfo.Span)

        Return II
    End Function
    ''' <summary>
    ''' Builds a concrete section holding a copy of the beam, so PositionedBeam itself is not moved:
    ''' the copy is placed at (8, 8), takes E and the first stress value of steel material
    ''' steelribid, and has its rotation reduced by 198.
    ''' </summary>
    Friend Overrides Function getconcreteSection() As SectionModule.ConcreteSection
        Dim part As New SectionModule.ConcreteSection(1) With {.IsEnabled = 0, .IsFlipped = 1}

        Dim smallsecBeam As SectionModule.PositionedSteelBeam = SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeam)
        smallsecBeam.CentroidX = (8)
        smallsecBeam.CentroidY = (8)
        smallsecBeam.SteelSection.E = CountryLookup.Project3D.Steel(steelribid).ElasticModulus
        smallsecBeam.SteelSection.Fy = CountryLookup.Project3D.Steel(steelribid).Stresses(1)
        smallsecBeam.SteelSection.Rotation -= (198)
        part.SteelBeams.Add(smallsecBeam)
        part.HasSteelBeams = 0


        Return part

    End Function
    ''' <summary>
    ''' Clamps steelribid, then writes E and Fy from that steel material into the beam's section
    ''' before returning it.
    ''' </summary>
    Friend Overrides Function getSteelSection() As SteelBeamXml.SteelBeamSection
        steelribid = Math.Min(steelribid, CountryLookup.Project3D.Steel.GetUpperBound(1))
        PositionedBeam.SteelSection.E = CountryLookup.Project3D.Steel(steelribid).ElasticModulus
        PositionedBeam.SteelSection.Fy = CountryLookup.Project3D.Steel(steelribid).Stresses(1)
        Return PositionedBeam.SteelSection

    End Function
    ''' <summary>
    ''' Recomputes Styp, draws a hatched band, two dash-dot lines at ±Styp / 11, the beam three
    ''' times at offsets Srib, 0 and −Srib, and a vertical dimension labelled with Srib and
    ''' GeneralInfo.Finish.
    ''' </summary>
    Public Overrides Sub draw2DSection(ByRef Pic As PictureBox, ByRef gr As Graphics)
        calculateStyp()

        Dim LiningPenL As New Pen(Brushes.Black, (0.26))
        sectionGraphics.define(Pic, Pic.BackColor, True, 1) 'Defines a new pic

        sectionGraphics.clearBackGround()
        Dim scale As Double = getScale(Pic)

        Dim HatchFillB As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.LightUpwardDiagonal, Color.Black, sectionGraphics._backColor)

        sectionGraphics.drawFillRectangular(LiningPenL, HatchFillB, ((195) / scale), Styp, scale, scale,
                                            PositionedBeam.CentroidY - PositionedBeam.SteelSection.D / (11) - (195) / scale / (11), 1, 1) '(0) do not draw

        If HasLagging Then

        End If
        'Draw the steelribs

        Dim ss As New Pen(Brushes.Black)
        ss.DashStyle = Drawing2D.DashStyle.DashDot
        ss.Width = 2
        sectionGraphics.drawline(ss, -sectionGraphics.width * (22) / scale, sectionGraphics.width * (22) / scale, -Styp / (11), -Styp / (11), scale, scale)
        sectionGraphics.drawline(ss, -sectionGraphics.width * (22) / scale, sectionGraphics.width * (22) / scale, Styp / (11), Styp / (11), scale, scale)

        'dRAW THE SECTION enlarged

        Dim h = PositionedBeam.SteelSection.D
        Dim Lagh = h / (11)
        Dim hs = h

        'Draw the section
        If HasLagging Then
            ' Since hs equals h, with lagging Lagh becomes the larger of h / 11 and h − h / 11;
            ' for example h 22 gives the larger of 2 and 20, that is 20.
            Lagh = Math.Max(h / (11), hs - h / (11))
        End If

        'Draw section
        sectionGraphics.drawSteelBeam(PositionedBeam, Brushes.Red, Pens.Black, scale, scale, (8), Srib)
        sectionGraphics.drawSteelBeam(PositionedBeam, Brushes.Red, Pens.Black, scale, scale, (8), (8))
        sectionGraphics.drawSteelBeam(PositionedBeam, Brushes.Red, Pens.Black, scale, scale, (8), -Srib)

        sectionGraphics.drawVertDim(Lagh, -Srib, Lagh, (1), Srib & CountryLookup.Project3D.GeneralInfo.Finish, (85) / scale, scale)


        sectionGraphics.RenderInPicture(gr)
    End Sub
    Public Overrides Sub draw2DSectionRib(ByRef Pic As PictureBox, ByRef gr As Graphics)

        Dim LiningPenL As New Pen(Brushes.Black, (0.26))
        sectionGraphics.define(Pic, Pic.BackColor, True, 1) 'Defines a new pic

        sectionGraphics.clearBackGround()
        ' The scale fits the beam depth to the smaller of the picture's width and height.
        Dim scale As Double = Math.Min((155) * Pic.Width / PositionedBeam.SteelSection.D, (155) * Pic.Height / PositionedBeam.SteelSection.D)
        sectionGraphics.drawSteelBeam(PositionedBeam, Brushes.Red, Pens.Black, scale, scale, (8), (8))
        sectionGraphics.RenderInPicture(gr)

    End Sub
    ''' <summary>
    ''' Takes the smaller of a width-based scale, using the larger of beam depth D and flange width
    ''' bf, and a height-based scale using Styp, returned as Single; Styp must be current, which is
    ''' why draw2DSection recomputes it first.
    ''' </summary>
    Public Function getScale(ByRef Pic As PictureBox)
        Return CSng(Math.Min((22) * Pic.Width / Math.Max(PositionedBeam.SteelSection.D, PositionedBeam.SteelSection.bf), (155) * Pic.Height / Styp))
    End Function

End Class
