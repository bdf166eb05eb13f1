' Models a lining section made of a concrete layer with an optional spray-in layer, two mesh rebar
' groups, an optional lattice girder or HEB rib, and fiber reinforcement options. Both
' constructors fill every field from defaults picked by the project unit system, then derive Styp
' and the equivalent stiffness properties, so those two calculations must always run after the
' geometry fields are set. The equivalent properties are per-unit quantities scaled by powers of
' the project Span. When a lattice and a rib are both flagged, the lattice takes precedence in
' every stiffness and spacing calculation. Further members serialize to XML, convert units, build
' a design concrete section, and draw the section.
Imports System.Xml

Friend Class CompositeLiningSection
    Inherits HelixPile.LiningSection


    ''' <summary>
    ''' Index into the project concrete material array; it supplies the concrete modulus and unit
    ''' weight in the stiffness and weight calculations and becomes ConcMatIndex of the design
    ''' section.
    ''' </summary>
    Public concId As Integer
    ''' <summary>
    ''' Concrete layer thickness as the formulas use it: it drives the base area and inertia terms,
    ''' and it is the design section height unless spray-in is combined with a lattice or rib.
    ''' </summary>
    Public SectionWidth As Double
    ''' <summary>
    ''' Strip length along the lining; calculateStyp derives it from the width or the governing
    ''' steel spacing, so a value stored in XML is replaced on load.
    ''' </summary>
    Public Styp As Double
    ''' <summary>
    ''' Rebar material index, passed to the design section as RebarMatIndex.
    ''' </summary>
    Public steelrebarId As Integer
    Public conventional2layer As Boolean = True
    ''' <summary>
    ''' Mesh layers; getconcreteSection maps entry 0 to the top face and entry 1 to the bottom face,
    ''' but only when the count matches a resource value.
    ''' </summary>
    Friend ReinforcementSets As New List(Of SectionModule.RebarGroup)
    Public steellatticeid As Integer
    ''' <summary>
    ''' When this and hasrib are both True, the lattice branch wins in calculateStyp,
    ''' calculateSdesign and every Calculate function, while draw2DSection draws both.
    ''' </summary>
    Public hasLatticebeam As Boolean = False
    ''' <summary>
    ''' Lattice girder data; its Spacing, Height, MomentOfInertiaX, MaterialId and steel area feed
    ''' the stiffness terms when hasLatticebeam is True.
    ''' </summary>
    Public LatticeSection As New RebarSection
    ''' <summary>
    ''' Index into the project steel array for the rib; a value of -1 is rewritten to 0 by
    ''' CalculateA, CalculateAConv and CalculateW before it is used as an index.
    ''' </summary>
    Public steelribid As Integer
    Public hasrib As Boolean = False
    ''' <summary>
    ''' Positioned rib profile; its area, Ixx and depth D feed the rib branches.
    ''' </summary>
    Public SteelBeam As SectionModule.PositionedSteelBeam
    ''' <summary>
    ''' Rib spacing; it divides the rib area and inertia, so it must be non-zero whenever hasrib is
    ''' True.
    ''' </summary>
    Public Srib As Double
    Public HasSprayin As Boolean
    ''' <summary>
    ''' SprayInWidth is the outer thickness reached by the spray-in layer; SectionLength is only
    ''' serialized and scaled by ModifyUnits in this class.
    ''' </summary>
    Public SprayInWidth, SectionLength As Double
    ''' <summary>
    ''' When True, draw2DSection skips drawing the rebar circles; the three fiber fields are handed
    ''' to the design section by getconcreteSection.
    ''' </summary>
    Public UseFiberReinforcement As Boolean = False
    Public fiberReinfPercent As Double = BinaryResources.GetDouble(16)
    Public FiberFactor As Double = BinaryResources.GetDouble(8)

    ' LiningSection.type of this kind: LiningRectangularSection is 0, and the tunnel checks take 0 and 1 as the reinforced linings they redesign.
    Private Enum LiningType
        Lattice = 1
    End Enum
    ' SteelSection.Type of the rib: an HEB I section, code 0 in the section drawings.
    Private Enum BMType
        Rib = 0
    End Enum

    ''' <summary>
    ''' Builds a named section with defaults: both branches turn off rib, lattice and spray-in, add
    ''' two "Rx24" rebar groups, and still load the HEB240 rib and LT240 lattice data so that
    ''' switching a flag on finds complete data.
    ''' </summary>
    Friend Sub New(ByVal name As String)
        Me.type = LiningType.Lattice
        Me.name = name

        ' The matching branch multiplies the width, spray-in width and rebar spacing by the
        ' project Scale; the other branch uses raw resource values for those three.
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = BinaryResources.GetInt(3) Then
            SectionWidth = BinaryResources.GetDouble(448) * CountryLookup.Project3D.GeneralInfo.Scale
            SprayInWidth = BinaryResources.GetDouble(3078) * CountryLookup.Project3D.GeneralInfo.Scale
            hasrib = False
            hasLatticebeam = False
            HasSprayin = False
            ' The list is created at declaration, so clearing first leaves exactly the two groups
            ' added below.
            ReinforcementSets.Clear()
            Dim Rx As New SectionModule.RebarGroup
            Rx.Space = BinaryResources.GetDouble(448) * CountryLookup.Project3D.GeneralInfo.Scale
            Rx.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Rx.CentreCoord = BinaryResources.GetDouble(3079) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Rx)

            Dim Ry As New SectionModule.RebarGroup
            Ry.Space = BinaryResources.GetDouble(448) * CountryLookup.Project3D.GeneralInfo.Scale
            Ry.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Ry.CentreCoord = BinaryResources.GetDouble(709) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Ry)


            'setup steel rib data

            GetSteelBeamFromDataBaseNew("HEB240", SteelBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, True)
            SteelBeam.SteelSection.Type = BMType.Rib
            Srib = BinaryResources.GetDouble(88)
            SteelBeam.CentroidX = BinaryResources.GetDouble(60)
            SteelBeam.SteelSection.Rotation = BinaryResources.GetDouble(198)

            LatticeSection.name = "LT240"
            LatticeSection.Spacing = BinaryResources.GetDouble(88)
            LatticeSection.CentroidY = BinaryResources.GetDouble(60)
            ' Lattice data is loaded by name after its spacing and centroid are assigned.
            LatticeSection.loadDataLatticeInSection(LatticeSection.name, 0)
            'Setting data for lattice beams


        Else
            SectionWidth = BinaryResources.GetDouble(95)
            SprayInWidth = BinaryResources.GetDouble(96)
            hasrib = False
            hasLatticebeam = False
            HasSprayin = False
            ReinforcementSets.Clear()
            Dim Rx As New SectionModule.RebarGroup
            Rx.Space = BinaryResources.GetDouble(95)
            Rx.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Rx.CentreCoord = BinaryResources.GetDouble(16) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Rx)

            Dim Ry As New SectionModule.RebarGroup
            Ry.Space = BinaryResources.GetDouble(95)
            Ry.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Ry.CentreCoord = BinaryResources.GetDouble(155) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Ry)


            'setup steel rib data
            GetSteelBeamFromDataBaseNew("HEB240", SteelBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, True)

            SteelBeam.SteelSection.Type = BMType.Rib
            Srib = BinaryResources.GetDouble(325)
            SteelBeam.CentroidX = BinaryResources.GetDouble(11)
            SteelBeam.SteelSection.Rotation = BinaryResources.GetDouble(198)

            LatticeSection.name = "LT240"
            LatticeSection.Spacing = BinaryResources.GetDouble(325)
            LatticeSection.CentroidY = BinaryResources.GetDouble(11)
            LatticeSection.loadDataLatticeInSection(LatticeSection.name, 0)
            'Setting data for lattice beams

        End If
        ' Order matters: Styp depends on width and spacings, and the properties depend on
        ' Styp-independent geometry plus the global project materials.
        calculateStyp()
        CalculatePropertieS()
    End Sub
    ''' <summary>
    ''' Parameterless constructor, also used by copyme; it always names the section "Lattice Girder"
    ''' and selects its defaults by testing the unit system against 0.
    ''' </summary>
    Friend Sub New()

        Me.type = LiningType.Lattice
        Me.name = Me.name

        If CountryLookup.Project3D.GeneralInfo.UnitSystem = 0 Then
            Me.name = "Lattice Girder"
            SectionWidth = BinaryResources.GetDouble(97)
            SprayInWidth = BinaryResources.GetDouble(195)
            hasrib = False
            hasLatticebeam = False
            HasSprayin = False
            ReinforcementSets.Clear()
            Dim Rx As New SectionModule.RebarGroup
            Rx.Space = BinaryResources.GetDouble(95)
            Rx.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Rx.CentreCoord = BinaryResources.GetDouble(16) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Rx)

            Dim Ry As New SectionModule.RebarGroup
            Ry.Space = BinaryResources.GetDouble(95)
            Ry.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Ry.CentreCoord = BinaryResources.GetDouble(155) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Ry)


            'setup steel rib data

            GetSteelBeamFromDataBaseNew("HEB240", SteelBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, True)
            SteelBeam.SteelSection.Type = BMType.Rib
            Srib = BinaryResources.GetDouble(88)
            SteelBeam.CentroidX = BinaryResources.GetDouble(60)
            SteelBeam.SteelSection.Rotation = BinaryResources.GetDouble(198)

            LatticeSection.name = "LT240"
            LatticeSection.Spacing = BinaryResources.GetDouble(88)
            LatticeSection.CentroidY = BinaryResources.GetDouble(60)
            LatticeSection.loadDataLatticeInSection(LatticeSection.name, 0)
            'Setting data for lattice beams

        Else
            Me.name = "Lattice Girder"
            SectionWidth = BinaryResources.GetDouble(95)
            SprayInWidth = BinaryResources.GetDouble(96)
            hasrib = False
            hasLatticebeam = False
            HasSprayin = False
            ReinforcementSets.Clear()
            Dim Rx As New SectionModule.RebarGroup
            Rx.Space = BinaryResources.GetDouble(95)
            Rx.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Rx.CentreCoord = BinaryResources.GetDouble(16) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Rx)

            Dim Ry As New SectionModule.RebarGroup
            Ry.Space = BinaryResources.GetDouble(95)
            Ry.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "Rx24")
            Ry.CentreCoord = BinaryResources.GetDouble(155) * CountryLookup.Project3D.GeneralInfo.Scale
            ReinforcementSets.Add(Ry)


            'setup steel rib data
            GetSteelBeamFromDataBaseNew("HEB240", SteelBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, True)

            SteelBeam.SteelSection.Type = BMType.Rib
            Srib = BinaryResources.GetDouble(325)
            SteelBeam.CentroidX = BinaryResources.GetDouble(11)
            SteelBeam.SteelSection.Rotation = BinaryResources.GetDouble(198)

            LatticeSection.name = "LT240"
            LatticeSection.Spacing = BinaryResources.GetDouble(325)
            LatticeSection.CentroidY = BinaryResources.GetDouble(11)
            LatticeSection.loadDataLatticeInSection(LatticeSection.name, 0)
            'Setting data for lattice beams

        End If
        calculateStyp()
        CalculatePropertieS()
    End Sub
    ''' <summary>
    ''' Default strip length is a resource multiple of SectionWidth; a lattice spacing overrides it,
    ''' otherwise a rib spacing does. With both flags True, Styp follows LatticeSection.Spacing and
    ''' Srib is ignored.
    ''' </summary>
    Public Sub calculateStyp()
        Styp = BinaryResources.GetDouble(93) * SectionWidth
        If hasLatticebeam Then
            Styp = BinaryResources.GetDouble(43) * LatticeSection.Spacing
        ElseIf hasrib Then
            Styp = BinaryResources.GetDouble(43) * Srib
        End If
    End Sub
    ''' <summary>
    ''' Design strip width: the lattice spacing, else the rib spacing, else a resource multiple of
    ''' SectionWidth. For example, a lattice at Spacing 1.0 yields a FlangeWidth of 1.0 in
    ''' getconcreteSection.
    ''' </summary>
    Public Function calculateSdesign()
        If hasLatticebeam Then
            calculateSdesign = LatticeSection.Spacing
        ElseIf hasrib Then
            calculateSdesign = Srib
        Else
            calculateSdesign = BinaryResources.GetDouble(15) * SectionWidth
        End If
    End Function
    ''' <summary>
    ''' Starts from the parameterless constructor, which already sets defaults and runs the
    ''' calculations, then overwrites the fields one by one.
    ''' </summary>
    Public Overrides Function copyme() As Object
        Dim t As New CompositeLiningSection
        t.name = Me.name
        t.concId = Me.concId
        t.SectionWidth = Me.SectionWidth
        t.Styp = Me.Styp
        t.conventional2layer = Me.conventional2layer
        ' Removes the two default groups the constructor added, so the copy holds only this
        ' section's groups.
        t.ReinforcementSets.Clear()
        For b = 0 To Me.ReinforcementSets.Count - 1
            t.ReinforcementSets.Add(Me.ReinforcementSets(b))
        Next
        t.steelrebarId = Me.steelrebarId
        t.hasLatticebeam = Me.hasLatticebeam
        ' Lattice and rib go through their own copy routines rather than being assigned directly.
        t.LatticeSection = Me.LatticeSection.copyme
        t.steellatticeid = Me.steellatticeid
        t.hasrib = Me.hasrib
        t.SteelBeam = copyPositionedSteelBeam(Me.SteelBeam)
        t.Srib = Me.Srib
        t.steelribid = Me.steelribid
        t.HasSprayin = Me.HasSprayin
        t.SprayInWidth = Me.SprayInWidth
        t.FiberFactor = Me.FiberFactor
        t.UseFiberReinforcement = Me.UseFiberReinforcement
        t.fiberReinfPercent = Me.fiberReinfPercent
        Return t
    End Function
    ''' <summary>
    ''' Returns the list object itself, so a caller that edits it edits this section's
    ''' reinforcement.
    ''' </summary>
    Public Function getWireMesh() As Object
        getWireMesh = ReinforcementSets
    End Function
    ''' <summary>
    ''' Replaces the whole list with the passed object; it must convert to List(Of RebarGroup) or
    ''' the late-bound assignment fails at run time. No recalculation is needed because the
    ''' stiffness functions do not read the reinforcement.
    ''' </summary>
    Public Sub addReinrforcement(ByRef Reinf As Object)
        Me.ReinforcementSets = Reinf

    End Sub
    ''' <summary>
    ''' Arguments are ByRef but only read; the values reach the design section through
    ''' getconcreteSection.
    ''' </summary>
    Public Sub setFiberOpts(ByRef Fe3 As Double, ByRef UseFiberReinforcement As Boolean, ByRef fiberReinfPercent As Double)
        Me.FiberFactor = Fe3
        Me.UseFiberReinforcement = UseFiberReinforcement
        Me.fiberReinfPercent = fiberReinfPercent
    End Sub
    ''' <summary>
    ''' Several tag names differ from the field names (Wc, Ws_Length, Ls_2_Width, Fe3), and
    ''' ReadFromXML must match these exact tags to restore the fields.
    ''' </summary>
    Public Overrides Sub WriteToXML(ByRef writer As XmlWriter, ByRef ID As String)

        writer.WriteStartElement("Lining")
        writer.WriteAttributeString("UniqueID", ID)
        writer.WriteElementString("Name", Me.name)
        writer.WriteElementString("concId", CStr(Me.concId))
        writer.WriteElementString("Wc", CStr(Me.SectionWidth))
        writer.WriteElementString("Styp", CStr(Me.Styp))
        writer.WriteElementString("steelrebarId", CStr(Me.steelrebarId))
        writer.WriteElementString("conventional2layer", CStr(Me.conventional2layer))

        ' Each group is cloned into an array for the shared writer; an empty list gives an array
        ' with upper bound -1, meaning zero length.
        Dim myReinf(Me.ReinforcementSets.Count - 1) As SectionModule.RebarGroup
        For i = 0 To Me.ReinforcementSets.Count - 1
            myReinf(i) = Me.ReinforcementSets(i).clone
        Next
        SectionModule.WriteReinforcementSetsToXML(writer, "Reinforcement", "Reinforcementset", myReinf)
        writer.WriteElementString("steellatticeid", CStr(Me.steellatticeid))
        writer.WriteElementString("hasLatticebeam", CStr(Me.hasLatticebeam))
        writer.WriteElementString("steelribid", CStr(Me.steelribid))
        writer.WriteElementString("hasrib", CStr(Me.hasrib))
        writer.WriteElementString("Srib", CStr(Me.Srib))

        ' Rib is written through the local helper with the fixed ID "0".
        WritePositionedSteelBeamToXML(Me.SteelBeam, writer, CStr(0))
        writer.WriteElementString("HasSprayin", CStr(Me.HasSprayin))
        writer.WriteElementString("Ws_Length", CStr(Me.SprayInWidth))

        writer.WriteElementString("Ls_2_Width", CStr(Me.SectionLength))
        writer.WriteElementString("UseFiberReinforcement", CStr(Me.UseFiberReinforcement))
        writer.WriteElementString("FiberReinfPercent", CStr(Me.fiberReinfPercent))
        writer.WriteElementString("Fe3", CStr(Me.FiberFactor))
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Unknown tags are ignored and missing ones leave the current (constructor default) value;
    ''' malformed text makes CInt, CDbl or CBool throw, and they parse with the current culture.
    ''' </summary>
    Public Sub ReadFromXML(ByRef node As XmlNodeList)

        For Each childnode As XmlNode In node
            Select Case childnode.LocalName
                Case "Name"
                    Me.name = childnode.InnerText
                Case "concId"
                    Me.concId = CInt(childnode.InnerText)
                Case "Wc"
                    Me.SectionWidth = CDbl(childnode.InnerText)
                Case "Styp"
                    Me.Styp = CDbl(childnode.InnerText)
                Case "steelrebarId"
                    Me.steelrebarId = CInt(childnode.InnerText)
                Case "conventional2layer"
                    Me.conventional2layer = CBool(childnode.InnerText)
                Case "Reinforcement"
                    ' The list is rebuilt from a three-slot array, so it always ends with three
                    ' entries whatever the XML holds.
                    Dim reinf(2) As SectionModule.RebarGroup
                    ReadReinforcementSetsFromXML(childnode.ChildNodes, reinf)
                    Me.ReinforcementSets.Clear()
                    For i = 0 To reinf.GetUpperBound(0)
                        Me.ReinforcementSets.Add(reinf(i))
                    Next
                Case "steellatticeid"
                    Me.steellatticeid = CInt(childnode.InnerText)
                Case "hasLatticebeam"
                    Me.hasLatticebeam = CBool(childnode.InnerText)
                Case "steelribid"
                    Me.steelribid = CInt(childnode.InnerText)
                Case "hasrib"
                    Me.hasrib = CBool(childnode.InnerText)
                Case "Srib"
                    Me.Srib = CDbl(childnode.InnerText)
                Case "ribsectionPositionedSteel"
                    Dim t As SectionModule.PositionedSteelBeam = Nothing
                    ReadPositionedSteelBeamToXML(t, childnode)
                    Me.SteelBeam = t
                Case "HasSprayin"
                    Me.HasSprayin = CBool(childnode.InnerText)
                Case "Ws_Length"
                    Me.SprayInWidth = CDbl(childnode.InnerText)
                Case "Ls_2_Width"
                    Me.SectionLength = CDbl(childnode.InnerText)
                Case "UseFiberReinforcement"
                    Me.UseFiberReinforcement = CBool(childnode.InnerText)
                Case "FiberReinfPercent"
                    Me.fiberReinfPercent = CDbl(childnode.InnerText)
                Case "Fe3"
                    Me.FiberFactor = CDbl(childnode.InnerText)
            End Select
        Next
        ' Recomputes Styp from the loaded width and spacings, overriding the stored Styp, then
        ' refreshes the equivalent properties from the global project.
        Me.calculateStyp()
        Me.CalculatePropertieS()
    End Sub
    ''' <summary>
    ''' Writes the centroid and the steel section as child elements of one PositionedSteelBeam
    ''' element; the section itself goes through WriteSteelBeamToXML with ID "1".
    ''' </summary>
    Public Sub WritePositionedSteelBeamToXML(ByRef beam As SectionModule.PositionedSteelBeam, ByRef writer As XmlWriter, ByRef ID As String)
        writer.WriteStartElement("PositionedSteelBeam")
        writer.WriteAttributeString("UniqueID", ID)
        writer.WriteElementString("x", CStr(beam.CentroidX))
        writer.WriteElementString("y", CStr(beam.CentroidY))
        writer.WriteElementString("Rotation", CStr(beam.IsInterior))
        WriteSteelBeamToXML(beam.SteelSection, writer, "SteelBeamMaterial", "1")

        writer.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Fills the passed beam in place by tag name; tags it does not know are skipped.
    ''' </summary>
    Public Sub ReadPositionedSteelBeamToXML(ByRef beam As SectionModule.PositionedSteelBeam, ByRef node As XmlNode)

        For Each childnode As XmlNode In node.ChildNodes
            Select Case childnode.LocalName
                Case "x"
                    beam.CentroidX = CDbl(childnode.InnerText)
                Case "y"
                    beam.CentroidY = CDbl(childnode.InnerText)
                Case "Rotation"
                    beam.IsInterior = CBool(childnode.InnerText)
                Case "SteelBeam"
                    ReadSteelBeamFromXML(beam.SteelSection, childnode)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Scales every length by U.D, for example a SectionWidth of 0.25 with U.D of 1000 becomes 250,
    ''' then recomputes the equivalent properties against the new project info rather than the
    ''' global one.
    ''' </summary>
    Friend Overrides Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)
        'Simple Properties
        SectionWidth *= U.D
        Styp *= U.D
        SprayInWidth *= U.D
        SectionLength *= U.D

        ' Each group is converted through the helper below, which also rounds when DoRound is
        ' True.
        For i = 0 To Me.ReinforcementSets.Count - 1
            ModifyUnits_ReinforcementSet(Me.ReinforcementSets(i), U, DoRound)

        Next

        ' Lattice converts its own dimensions.
        LatticeSection.ModifyUnits(U, DoRound)

        ModifyUnits_SteelPositioned(Me.SteelBeam, U, DoRound)

        Srib *= U.D

        ' Must run last, because it reads the already converted widths and spacings.
        CalculatePropertiesConv(U, infoNew, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.Steel)
    End Sub
    ''' <summary>
    ''' Converts the bar, scales steel area by the area factor and lengths by U.D, then optionally
    ''' rounds area to U.m decimals and lengths to U.i decimals; for example CentreCoord 0.05 with
    ''' U.D 1000 becomes 50.
    ''' </summary>
    Public Sub ModifyUnits_ReinforcementSet(ByRef rebarSet As SectionModule.RebarGroup, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        'Simple Properties
        SlabDesign.ModifyUnits_Rebar(rebarSet.Bar, U, DoRound)
        rebarSet.SteelArea *= U.CrossSectionArea
        rebarSet.CentreCoord *= U.D
        rebarSet.Space *= U.D

        If DoRound Then
            rebarSet.SteelArea = Math.Round(rebarSet.SteelArea, U.m)
            rebarSet.CentreCoord = Math.Round(rebarSet.CentreCoord, U.i)
            rebarSet.Space = Math.Round(rebarSet.Space, U.i)
        End If

    End Sub
    ''' <summary>
    ''' Only the centroid is scaled here; rotation is left untouched, and the profile dimensions go
    ''' through ModifyUnits_SteelBeam.
    ''' </summary>
    Public Sub ModifyUnits_SteelPositioned(ByRef beam As SectionModule.PositionedSteelBeam, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        beam.CentroidX *= U.D
        beam.CentroidY *= U.D

        If DoRound Then
            beam.CentroidX = Math.Round(beam.CentroidX, U.i)
            beam.CentroidY = Math.Round(beam.CentroidY, U.i)
        End If
        ModifyUnits_SteelBeam(beam.SteelSection, U, DoRound)
    End Sub


    ''' <summary>
    ''' Conversion counterpart of CalculatePropertieS: it uses the passed project info and materials
    ''' and applies U.E to the concrete modulus; it sets modulus, area, inertia and height but
    ''' leaves SectionModulusEq as it was.
    ''' </summary>
    Public Sub CalculatePropertiesConv(ByRef U As UnitConversions.UnitConversion, ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef ConcMat() As MaterialRoutines.Material, ByRef SteelMat() As MaterialRoutines.Material)
        ' Modulus is divided by a Span power for unit system 1 or when Finish equals Revision, and
        ' multiplied by Width otherwise.
        If infoNew.UnitSystem = 1 Or infoNew.Finish = infoNew.Revision Then
            ElasticModulusEq = ConcMat(concId).ElasticModulus * U.E / (infoNew.Span ^ BinaryResources.GetDouble(11))
        Else
            ElasticModulusEq = ConcMat(concId).ElasticModulus * U.E * infoNew.Width
        End If

        AreaEq = CalculateAConv(infoNew, SteelMat, ConcMat) * infoNew.Span ^ BinaryResources.GetDouble(11)
        InertiaEq = CalculateIConv(infoNew, SteelMat, ConcMat) * infoNew.Span ^ BinaryResources.GetDouble(15)
        HeightEq = CalculateH() * infoNew.Span
    End Sub
    ''' <summary>
    ''' Each equivalent property is the per-unit result of a Calculate function scaled by a Span
    ''' power, all read from the global project.
    ''' </summary>
    Public Overrides Sub CalculatePropertieS()

        If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Or CountryLookup.Project3D.GeneralInfo.Finish = CountryLookup.Project3D.GeneralInfo.Revision Then
            ElasticModulusEq = CountryLookup.Project3D.Concrete(concId).ElasticModulus / (CountryLookup.Project3D.GeneralInfo.Span ^ BinaryResources.GetDouble(11))
        Else
            ElasticModulusEq = CountryLookup.Project3D.Concrete(concId).ElasticModulus * CountryLookup.Project3D.GeneralInfo.Width
        End If

        AreaEq = CalculateA(CountryLookup.Project3D.Steel, CountryLookup.Project3D.Concrete) * CountryLookup.Project3D.GeneralInfo.Span ^ BinaryResources.GetDouble(11)
        InertiaEq = CalculateI(CountryLookup.Project3D.Steel, CountryLookup.Project3D.Concrete) * CountryLookup.Project3D.GeneralInfo.Span ^ BinaryResources.GetDouble(15)
        HeightEq = CalculateH() * CountryLookup.Project3D.GeneralInfo.Span
        SectionModulusEq = CalculateW(CountryLookup.Project3D.Steel, CountryLookup.Project3D.Concrete) * CountryLookup.Project3D.GeneralInfo.Span ^ BinaryResources.GetDouble(11)
    End Sub
    ''' <summary>
    ''' Thickness is SectionWidth, or SprayInWidth when spray-in is on and that is larger; for
    ''' example 0.25 and 0.30 give 0.30. If the result equals the resource value GetDouble(8), the
    ''' lattice height or rib depth is used instead.
    ''' </summary>
    Function CalculateH()
        Dim hc As Double = SectionWidth
        If HasSprayin Then
            hc = Math.Max(hc, SprayInWidth)
        End If
        If hasLatticebeam = True Then
            If hc = BinaryResources.GetDouble(8) Then hc = LatticeSection.Height
        ElseIf hasrib = True Then
            If hc = BinaryResources.GetDouble(8) Then hc = SteelBeam.SteelSection.D
        End If
        CalculateH = hc
    End Function
    ''' <summary>
    ''' Base concrete term proportional to SectionWidth and Scale, plus the steel area smeared over
    ''' spacing times Span and multiplied by the modular ratio Es/Ec. For example, with Es 210000
    ''' and Ec 30000 the smeared steel area counts seven times.
    ''' </summary>
    Function CalculateAConv(ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef SteelMat() As MaterialRoutines.Material, ByRef ConcMat() As MaterialRoutines.Material)
        'calculate Area of the section
        Dim ARebar As Double
        ARebar = SectionWidth * (BinaryResources.GetDouble(9) * infoNew.Scale)

        'ADD latticebeam
        If hasLatticebeam = True Then
            If HasSprayin Then ARebar = SectionWidth * (BinaryResources.GetDouble(9) * infoNew.Scale)
            CalculateAConv = ARebar + (LatticeSection.GetSteelArea() / (LatticeSection.Spacing * infoNew.Span)) * SteelMat(LatticeSection.MaterialId).ElasticModulus / ConcMat(concId).ElasticModulus
        ElseIf hasrib Then
            If HasSprayin Then ARebar = SectionWidth * (BinaryResources.GetDouble(9) * infoNew.Scale)
            ' Rewrites the field itself, so a -1 rib material becomes 0 permanently.
            If steelribid = -1 Then steelribid = 0
            CalculateAConv = ARebar + (SteelBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(steelribid).ElasticModulus / ConcMat(concId).ElasticModulus
        Else
            CalculateAConv = ARebar
        End If
    End Function

    ''' <summary>
    ''' Same smeared-area formula as CalculateAConv, with Scale and Span read from the global
    ''' project.
    ''' </summary>
    Function CalculateA(ByRef SteelMat() As MaterialRoutines.Material, ByRef ConcMat() As MaterialRoutines.Material)
        'calculate Area of the section
        Dim ARebar As Double
        ARebar = SectionWidth * (BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale)

        'ADD latticebeam
        If hasLatticebeam = True Then
            If HasSprayin Then ARebar = SectionWidth * (BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale)
            CalculateA = ARebar + (LatticeSection.GetSteelArea() / (LatticeSection.Spacing * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(LatticeSection.MaterialId).ElasticModulus / ConcMat(concId).ElasticModulus
        ElseIf hasrib Then
            If HasSprayin Then ARebar = SectionWidth * (BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale)
            If steelribid = -1 Then steelribid = 0
            CalculateA = ARebar + (SteelBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(steelribid).ElasticModulus / ConcMat(concId).ElasticModulus
        Else
            CalculateA = ARebar
        End If
    End Function
    ''' <summary>
    ''' Weight-type sum: the base concrete term times the concrete unit weight, plus smeared steel
    ''' area times a steel unit weight from the rib material index.
    ''' </summary>
    Function CalculateW(ByRef SteelMat() As MaterialRoutines.Material, ByRef ConcMat() As MaterialRoutines.Material)
        Dim ARebar As Double
        ARebar = SectionWidth * (BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale) * ConcMat(concId).UnitWeight
        'ADD latticebeam
        If hasLatticebeam = True Then
            CalculateW = ARebar + (LatticeSection.GetSteelArea() / (LatticeSection.Spacing * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(steelribid).UnitWeight
        ElseIf hasrib Then
            If steelribid = -1 Then steelribid = 0
            CalculateW = ARebar + (SteelBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(steelribid).UnitWeight

        Else
            CalculateW = ARebar
        End If
    End Function
    ''' <summary>
    ''' Base concrete inertia from SectionWidth raised to a resource power, plus lattice
    ''' MomentOfInertiaX or rib Ixx smeared over spacing times Span and multiplied by Es/Ec.
    ''' </summary>
    Function CalculateIConv(ByRef infoNew As ProjectInfoHelper.ProjectInfo2, ByRef SteelMat() As MaterialRoutines.Material, ByRef ConcMat() As MaterialRoutines.Material)
        'calculate Inertia of the section
        Dim IRebar As Double
        IRebar = BinaryResources.GetDouble(9) * infoNew.Scale * (SectionWidth ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)

        If hasLatticebeam = True Then
            If HasSprayin Then IRebar = BinaryResources.GetDouble(9) * infoNew.Scale * (SectionWidth ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)

            CalculateIConv = IRebar + (LatticeSection.MomentOfInertiaX / (LatticeSection.Spacing * infoNew.Span)) * SteelMat(LatticeSection.MaterialId).ElasticModulus / ConcMat(concId).ElasticModulus
        ElseIf hasrib Then
            If HasSprayin Then IRebar = BinaryResources.GetDouble(9) * infoNew.Scale * (SectionWidth ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
            CalculateIConv = IRebar + (SteelBeam.SteelSection.Ixx / (Srib * infoNew.Span)) * SteelMat(steelribid).ElasticModulus / ConcMat(concId).ElasticModulus
        Else
            CalculateIConv = IRebar
        End If
    End Function
    ''' <summary>
    ''' Global-project counterpart of CalculateIConv, used by CalculatePropertieS.
    ''' </summary>
    Function CalculateI(ByRef SteelMat() As MaterialRoutines.Material, ByRef ConcMat() As MaterialRoutines.Material)
        'calculate Inertia of the section
        Dim IRebar As Double
        IRebar = BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale * (SectionWidth ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)

        If hasLatticebeam = True Then
            If HasSprayin Then IRebar = BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale * (SectionWidth ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)

            CalculateI = IRebar + (LatticeSection.MomentOfInertiaX / (LatticeSection.Spacing * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(LatticeSection.MaterialId).ElasticModulus / ConcMat(concId).ElasticModulus
        ElseIf hasrib Then
            If HasSprayin Then IRebar = BinaryResources.GetDouble(9) * CountryLookup.Project3D.GeneralInfo.Scale * (SectionWidth ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
            CalculateI = IRebar + (SteelBeam.SteelSection.Ixx / (Srib * CountryLookup.Project3D.GeneralInfo.Span)) * SteelMat(steelribid).ElasticModulus / ConcMat(concId).ElasticModulus
        Else
            CalculateI = IRebar
        End If
    End Function

    ''' <summary>
    ''' Builds a rectangular design section whose flange width is the design strip width from
    ''' calculateSdesign; rebar, fiber data and an optional rib are attached afterwards.
    ''' </summary>
    Friend Overrides Function getconcreteSection() As SectionModule.ConcreteSection
        Dim concreteSection1 As SectionModule.ConcreteSection
        Dim count As Integer
        count = 0
        concreteSection1 = New SectionModule.ConcreteSection(count)
        concreteSection1.IsEnabled = True
        concreteSection1.IsFlipped = False

        ' Rib or lattice combined with spray-in gives a height and web thickness that combine
        ' SectionWidth and SprayInWidth with resource weights.
        If hasrib = True And HasSprayin = True Then
            count = 1
            concreteSection1 = New SectionModule.ConcreteSection(count)
            concreteSection1.Name = name
            concreteSection1.Type = SectionModule.ConcreteSection.TypeRectangular
            concreteSection1.ConcMatIndex = Me.concId
            concreteSection1.RebarMatIndex = Me.steelrebarId
            concreteSection1.FlangeWidth = calculateSdesign()
            concreteSection1.Height = BinaryResources.GetDouble(155) * SectionWidth + BinaryResources.GetDouble(82) * SprayInWidth
            concreteSection1.WebThickness = BinaryResources.GetDouble(155) * SectionWidth + BinaryResources.GetDouble(82) * SprayInWidth

        ElseIf hasLatticebeam = True And HasSprayin = True Then
            count = 1
            concreteSection1 = New SectionModule.ConcreteSection(count)
            concreteSection1.Name = name
            concreteSection1.Type = SectionModule.ConcreteSection.TypeRectangular
            concreteSection1.ConcMatIndex = Me.concId
            concreteSection1.RebarMatIndex = Me.steelrebarId
            concreteSection1.FlangeWidth = calculateSdesign()
            concreteSection1.Height = BinaryResources.GetDouble(155) * SectionWidth + BinaryResources.GetDouble(82) * SprayInWidth
            concreteSection1.WebThickness = BinaryResources.GetDouble(155) * SectionWidth + BinaryResources.GetDouble(82) * SprayInWidth
            concreteSection1.Area = concreteSection1.FlangeWidth * concreteSection1.Height
        Else
            ' Without that combination the section is a full rectangle: height SectionWidth and
            ' web thickness equal to the flange width.
            count = 1
            concreteSection1 = New SectionModule.ConcreteSection(count)
            concreteSection1.Name = name
            concreteSection1.Type = SectionModule.ConcreteSection.TypeRectangular
            concreteSection1.ConcMatIndex = Me.concId
            concreteSection1.RebarMatIndex = Me.steelrebarId
            concreteSection1.FlangeWidth = calculateSdesign()
            concreteSection1.Height = SectionWidth
            concreteSection1.WebThickness = concreteSection1.FlangeWidth
            concreteSection1.Area = concreteSection1.FlangeWidth * concreteSection1.Height
        End If

        concreteSection1.UseFiberReinforcement = UseFiberReinforcement
        concreteSection1.ElasticModulusSteel = FiberFactor
        concreteSection1.fiberReinfPercent = fiberReinfPercent

        ' Each face gets a one-element array holding an empty group, so consumers find an element
        ' even when the mapping below is skipped.
        concreteSection1.RStop = New SectionModule.RebarGroup(0) {}
        concreteSection1.RSbot = New SectionModule.RebarGroup(0) {}
        concreteSection1.RSleft = New SectionModule.RebarGroup(0) {}
        concreteSection1.RSright = New SectionModule.RebarGroup(0) {}
        concreteSection1.RStop(0) = New SectionModule.RebarGroup
        concreteSection1.RSbot(0) = New SectionModule.RebarGroup
        concreteSection1.RSleft(0) = New SectionModule.RebarGroup
        concreteSection1.RSright(0) = New SectionModule.RebarGroup

        If ReinforcementSets.Count = BinaryResources.GetInt(3) Then
            concreteSection1.RStop(0) = ReinforcementSets(0)
            concreteSection1.RStop(0).Position2 = Int(concreteSection1.FlangeWidth / concreteSection1.RStop(0).Space)

            concreteSection1.RSbot(0) = ReinforcementSets(1)
            ' Bottom cover is measured from the opposite face: SectionWidth 0.30 and CentreCoord
            ' 0.05 give 0.25.
            concreteSection1.RSbot(0).CentreCoord = SectionWidth - ReinforcementSets(1).CentreCoord
            ' Position2 holds the number of whole bars across the flange: FlangeWidth 1.0 and
            ' Space 0.15 give Int(6.67) = 6.
            concreteSection1.RSbot(0).Position2 = Int(concreteSection1.FlangeWidth / concreteSection1.RSbot(0).Space)

        End If

        ' Rib enters as a copy with its centroid reset, its E and Fy taken from the steel table at
        ' steelribid, and the same rotation the constructors assign subtracted, so a default rib
        ' enters with that offset removed.
        If hasrib = True Then
            Dim ts As SectionModule.PositionedSteelBeam = copyPositionedSteelBeam(Me.SteelBeam)
            ts.CentroidX = BinaryResources.GetDouble(8)
            ts.CentroidY = BinaryResources.GetDouble(8)
            ts.SteelSection.E = CountryLookup.Project3D.Steel(steelribid).ElasticModulus
            ts.SteelSection.Fy = CountryLookup.Project3D.Steel(steelribid).Stresses(0)
            ts.SteelSection.Rotation = ts.SteelSection.Rotation - BinaryResources.GetDouble(198)

            concreteSection1.SteelBeams.Add(ts)
            concreteSection1.HasSteelBeams = True
        End If

        Return concreteSection1
    End Function

    ''' <summary>
    ''' Styp is recomputed first so the drawing follows the current flags; layers are drawn
    ''' bottom-up (ground hatch, concrete or spray-in, dimensions, dashed strip edges, bars, then
    ''' lattice or rib) and rendered at the end.
    ''' </summary>
    Public Overrides Sub draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Graphics)

        calculateStyp()
        Dim pen1 As New Pen(Brushes.Black, BinaryResources.GetFloat(26))
        sectionGraphics.define(illustration, illustration.BackColor, False, 0)
        'SET UP GRAPHICS
        sectionGraphics.clearBackGround()
        ' One scale for both axes, so the section is drawn without distortion.
        Dim scale As Double = getScale(illustration)

        Dim br As Drawing2D.HatchBrush = New Drawing2D.HatchBrush(BinaryResources.GetInt(259), Color.Black, sectionGraphics._backColor)
        sectionGraphics.drawFillRectangular(pen1, br, BinaryResources.GetDouble(195) / scale, Styp, scale, scale, -SectionWidth / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(195) / scale / BinaryResources.GetDouble(11), 0, False)

        ' With spray-in the concrete outline comes from getSprayinNodes and both thicknesses are
        ' dimensioned; otherwise a plain rectangle and a single thickness dimension are drawn.
        If HasSprayin Then
            Dim sprayNodes = getSprayinNodes()
            sectionGraphics.drawFillPolygon(pen1, Brushes.LightGray, sprayNodes, scale, 0, 0)
            Dim s As String = Math.Round(SectionWidth, CountryLookup.Project3D.GeneralInfo.Alignment) & CountryLookup.Project3D.GeneralInfo.Finish
            sectionGraphics.drawHorDim(-SectionWidth / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(11), SectionWidth / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(11), s, BinaryResources.GetDouble(1687) / scale, scale)
            s = Math.Round(SprayInWidth, CountryLookup.Project3D.GeneralInfo.Alignment) & CountryLookup.Project3D.GeneralInfo.Finish
            sectionGraphics.drawHorDim(-SectionWidth / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(43), SprayInWidth - SectionWidth / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(43), s, 0, scale)
        Else
            sectionGraphics.drawFillRectangular(pen1, Brushes.LightGray, SectionWidth, Styp, scale, scale, 0, 0, True)
            Dim s As String = Math.Round(SectionWidth, CountryLookup.Project3D.GeneralInfo.Alignment) & CountryLookup.Project3D.GeneralInfo.Finish
            sectionGraphics.drawHorDim(-SectionWidth / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(11), SectionWidth / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(11), s, BinaryResources.GetDouble(1687) / scale, scale)

        End If


        Dim pen2 As New Pen(Brushes.Black)
        pen2.DashStyle = BinaryResources.GetInt(2)
        pen2.Width = BinaryResources.GetFloat(2)
        sectionGraphics.drawline(pen2, -sectionGraphics.width * BinaryResources.GetDouble(22) / scale, sectionGraphics.width * BinaryResources.GetDouble(22) / scale, -Styp / BinaryResources.GetDouble(11), -Styp / BinaryResources.GetDouble(11), scale, scale)
        sectionGraphics.drawline(pen2, -sectionGraphics.width * BinaryResources.GetDouble(22) / scale, sectionGraphics.width * BinaryResources.GetDouble(22) / scale, Styp / BinaryResources.GetDouble(11), Styp / BinaryResources.GetDouble(11), scale, scale)


        ' Bars are drawn only for conventional reinforcement, one column per group at its
        ' CentreCoord from the inner face.
        If ReinforcementSets.Count > 0 And UseFiberReinforcement = False Then
            For i = 0 To Me.ReinforcementSets.Count - 1
                Dim dia = ReinforcementSets(i).Bar.Diameter
                Dim spacing = ReinforcementSets(i).Space
                Dim y As Double
                y = -Styp / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(22) * spacing

                sectionGraphics.drawVertDim(-SectionWidth / BinaryResources.GetDouble(11) + ReinforcementSets(i).CentreCoord, y, -SectionWidth / BinaryResources.GetDouble(11) + ReinforcementSets(i).CentreCoord, y + spacing, spacing & CountryLookup.Project3D.GeneralInfo.Finish, BinaryResources.GetDouble(16) * spacing, scale)
                ' Circles repeat every spacing until the far strip edge, so Space must be positive
                ' or the loop never ends.
                Do While y < Styp / BinaryResources.GetDouble(11)
                    sectionGraphics.drawFillCircle(pen1, Brushes.Black, dia, scale, -SectionWidth / BinaryResources.GetDouble(11) + ReinforcementSets(i).CentreCoord, y, False)
                    y += spacing
                Loop

            Next
        End If

        If hasLatticebeam Then
            Dim x As Double = SectionWidth / BinaryResources.GetDouble(11)
            ' Spacing dimension goes beyond the outer face, which is the spray-in extent when that
            ' reaches further than half the width.
            If Me.HasSprayin = True Then x = Math.Max(SectionWidth / BinaryResources.GetDouble(11), SprayInWidth - SectionWidth / BinaryResources.GetDouble(11))
            sectionGraphics.drawVertDim(x, -LatticeSection.Spacing, x, 0, LatticeSection.Spacing & CountryLookup.Project3D.GeneralInfo.Finish, BinaryResources.GetDouble(85) / scale, scale)
            ' Three girders are drawn: at +Spacing, at a resource offset, and at -Spacing.
            LatticeSection.draw2dsection(sectionGraphics, scale, LatticeSection.Spacing, -SectionWidth / BinaryResources.GetDouble(11))
            LatticeSection.draw2dsection(sectionGraphics, scale, BinaryResources.GetDouble(8), -SectionWidth / BinaryResources.GetDouble(11))
            LatticeSection.draw2dsection(sectionGraphics, scale, -LatticeSection.Spacing, -SectionWidth / BinaryResources.GetDouble(11))
        End If
        If hasrib Then
            Dim x As Double = SectionWidth / BinaryResources.GetDouble(11)
            If Me.HasSprayin = True Then x = Math.Max(SectionWidth / BinaryResources.GetDouble(11), SprayInWidth - SectionWidth / BinaryResources.GetDouble(11))
            ' Three rib copies are drawn at +Srib, a resource offset and -Srib, matching the
            ' lattice layout.
            sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, scale, scale, -SectionWidth / BinaryResources.GetDouble(11), Srib)
            sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, scale, scale, -SectionWidth / BinaryResources.GetDouble(11), BinaryResources.GetDouble(8))
            sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, scale, scale, -SectionWidth / BinaryResources.GetDouble(11), -Srib)
            sectionGraphics.drawVertDim(x, -Srib, x, 0, Srib & CountryLookup.Project3D.GeneralInfo.Finish, BinaryResources.GetDouble(85) / scale, scale)
        End If

        'set up graphics size and write everything on them
        sectionGraphics.RenderInPicture(graphics)
    End Sub

    ''' <summary>
    ''' Draws only the rib profile, scaled so its depth D fits both the picture width and height; D
    ''' must be non-zero.
    ''' </summary>
    Public Overrides Sub draw2DSectionRib(ByRef illustration As PictureBox, ByRef graphics As Graphics)

        Dim pen1 As New Pen(Brushes.Black, BinaryResources.GetFloat(26))
        sectionGraphics.define(illustration, illustration.BackColor, False, 0)
        'SET UP GRAPHICS
        sectionGraphics.clearBackGround()
        Dim scale As Double = Math.Min(BinaryResources.GetDouble(155) * illustration.Width / Me.SteelBeam.SteelSection.D, BinaryResources.GetDouble(155) * illustration.Height / Me.SteelBeam.SteelSection.D)

        sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, scale, scale, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

        'set up graphics size and write everything on them
        sectionGraphics.RenderInPicture(graphics)
    End Sub
    ''' <summary>
    ''' Builds the spray-in outline polygon: for a fixed number of repeats along the strip, two runs
    ''' of points follow a curve whose coefficient c grows with the excess SprayInWidth -
    ''' SectionWidth, then three corner points close it along the inner face. Points swap axes, so
    ''' the curve value becomes X and the position along the strip becomes Y. With SprayInWidth
    ''' equal to SectionWidth, c and Ys are 0 and the outer edge is flat at SprayInWidth.
    ''' </summary>
    Public Function getSprayinNodes()
        Dim x As Double
        Dim Ys As Double
        Dim c As Double
        Dim ss As Double
        Dim tyresList As New List(Of Drawing.PointF)
        Dim y3 As New List(Of Double)
        Dim x3 As New List(Of Double)

        ss = Styp / BinaryResources.GetDouble(92)
        c = BinaryResources.GetDouble(11) * (SprayInWidth - SectionWidth) / (ss ^ BinaryResources.GetDouble(43))
        Ys = BinaryResources.GetDouble(399) * ss * c / BinaryResources.GetDouble(11)

        ' Each repeat starts further along the strip by a resource fraction of Styp, giving
        ' repeated arches.
        For i = 0 To BinaryResources.GetInt(3)
            x = -Styp / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(430) * Styp * i
            For j = 0 To BinaryResources.GetInt(20)
                Dim xj As Double = x + j * ss / BinaryResources.GetDouble(85)
                Dim yj As Double = c * (ss - ss * j / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(43) + Ys * ((ss - ss * j / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(11)) + SprayInWidth
                x3.Add(xj)
                y3.Add(yj)

                tyresList.Add(New Drawing.PointF(CSng(yj - SectionWidth / BinaryResources.GetDouble(11)), CSng(xj)))
            Next

            ' Second run mirrors the first, rising from the lowest point back to the full offset.
            For k = 0 To BinaryResources.GetInt(20)
                Dim xk As Double = x + ss + k * ss / BinaryResources.GetDouble(85)
                Dim yk As Double = c * (ss * k / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(43) + Ys * ((ss * k / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(11)) + SprayInWidth

                tyresList.Add(New Drawing.PointF(CSng(yk - SectionWidth / BinaryResources.GetDouble(11)), CSng(xk)))
                x3.Add(xk)
                y3.Add(yk)
            Next
        Next

        tyresList.Add(New Drawing.PointF(CSng(SectionWidth / BinaryResources.GetDouble(11)), CSng(Styp / BinaryResources.GetDouble(11))))
        tyresList.Add(New Drawing.PointF(CSng(-SectionWidth / BinaryResources.GetDouble(11)), CSng(Styp / BinaryResources.GetDouble(11))))
        tyresList.Add(New Drawing.PointF(CSng(-SectionWidth / BinaryResources.GetDouble(11)), CSng(-Styp / BinaryResources.GetDouble(11))))

        ' The list is copied into an array because drawFillPolygon takes an array of points.
        Dim sprayNodes(tyresList.Count - 1) As Drawing.PointF
        For i = 0 To tyresList.Count - 1
            sprayNodes(i) = tyresList(i)
        Next
        Return sprayNodes
    End Function
    ''' <summary>
    ''' Takes the smaller of the width and height fit ratios so the whole section fits the picture;
    ''' the width ratio uses the larger of SectionWidth and SprayInWidth even with spray-in off, and
    ''' Styp must be non-zero.
    ''' </summary>
    Public Function getScale(ByRef illustration As PictureBox)
        getScale = CSng(Math.Min(BinaryResources.GetDouble(22) * illustration.Width / Math.Max(SectionWidth, SprayInWidth), BinaryResources.GetDouble(155) * illustration.Height / Styp))

    End Function
End Class
