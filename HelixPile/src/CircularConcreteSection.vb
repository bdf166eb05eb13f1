' Models a circular reinforced concrete section that can also hold embedded steel beams and
' user-defined rebar layers, and serves its stiffness properties, drawings, XML persistence,
' design checks and analysis-model output. The scalar fields (diameter, Height, bar count and
' area, material ids) are the editable data, and ParametrizationConcreteSection rebuilds
' SectionConcreteSection from them; the constructor, cloneMe and ReadFromXML end with that call,
' while ParametrizationFromConcreteSection copies the other way.
' ParametrizationConcreteDetailedSection must run before GetChecks, GetChecksYY or the
' detailed-section getters, since it creates both SectionState objects. The getA, getI, getD and
' getMass results feed getElasticSection, GenerateSection emits materials and the section under
' consecutive ids, and the 3D functions build vertex, index and colour arrays for a disk.
Imports System.Math
Imports DeepExCloud

Friend Class CircularConcreteSection
    Inherits ParentSection

    Public SectionType As Integer = 0
    Public Diameter As Double
    ''' <summary>
    ''' Used as the centre coordinate of the longitudinal rebar groups (CentreCoord), saved as "hc"
    ''' and set from the cover argument in WizardInput; it also sets the default shear spacing in
    ''' the constructor.
    ''' </summary>
    Public Height As Double
    ''' <summary>
    ''' Copied into Cclear of the top and bottom rebar groups when the parametrized section is
    ''' built.
    ''' </summary>
    Public hcClear As Double
    Public ClearanceType As Integer
    ''' <summary>
    ''' Number of longitudinal bars, passed on as Position2 of the rebar groups.
    ''' </summary>
    Public Nlong As Single
    ''' <summary>
    ''' Area of one longitudinal bar; wherever a bar diameter is needed it is derived as Sqrt(4 *
    ''' Along / PI).
    ''' </summary>
    Public Along As Single
    Public Nbundle As Single
    Public Atrans As Single
    Public Strans As Single
    ''' <summary>
    ''' Cached results overwritten by each call of getI, getA or getAbearing, and written to XML as
    ''' they stand at save time.
    ''' </summary>
    Public Ieq As Single
    Public Aeq As Single

    Public ConcreteId As Integer
    Public SteelRebarId As Integer
    Public nameLong As String
    Public nameTrans As String
    Public ShearSpace As Double
    Public ShearSpaceSecondary As Double


    ''' <summary>
    ''' Rebuilt from the scalar fields by ParametrizationConcreteSection; the detailed sections and
    ''' getConcreteSection work on this object.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend DetailedSection As SectionAnalysis.SectionState
    ''' <summary>
    ''' Weak-axis copy and its state; both stay Nothing until ParametrizationConcreteDetailedSection
    ''' runs.
    ''' </summary>
    Friend SectionConcreteSectionYY As SectionModule.ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState

    Public hasUserDefinedReinforcement As Boolean
    ''' <summary>
    ''' Read by the analysis and drawing code only while hasUserDefinedReinforcement is True;
    ''' cloneMe copies the layers only in that case.
    ''' </summary>
    Public UserRebars As New List(Of SectionModule.ReinforcementLayer)
    Public hasSteelBeams As Boolean
    ''' <summary>
    ''' Beams flagged IsInterior count toward getI, getMass and the drawings but are left out of
    ''' getA, getAbearing, getD, getDside and getPerimeter.
    ''' </summary>
    Public PositionedBeams As New List(Of SectionModule.PositionedSteelBeam)

    ''' <summary>
    ''' Drawing helpers kept for the object's lifetime and re-fed with current data on every
    ''' DrawSection or DrawSide call.
    ''' </summary>
    Public GraphicsCircular As New GraphicsConcreteCircular
    Public GraphicsCircularSide As New GraphicsConcreteCircularSide
    Public Prestress As New SectionModule.PrestressParameters

#Region "Properties"

    ' For 3D graphic
    Public numVertex As Integer = BinaryResources.GetInt(33)
    ''' <summary>
    ''' Array sizes of the 3D buffers: the same resource values size the vertex arrays,
    ''' SectionIndices, SideIndices, WireIndices and WireSideIndices.
    ''' </summary>
    Public numIndices As Integer = BinaryResources.GetInt(843)
    Public numSideNdices As Integer = BinaryResources.GetInt(169)
    Public numWireIndices As Integer = BinaryResources.GetInt(291)
    Public numWireSideIndices As Integer = BinaryResources.GetInt(291)

#End Region
    ''' <summary>
    ''' Fills every scalar with defaults (bar names and areas from MOD_Concrete.Rebars entries 3 and
    ''' 1, dimensions from resources) and then builds the parametrized section, so
    ''' SectionConcreteSection exists as soon as the object does.
    ''' </summary>
    Sub New(ByVal sectionName)
        Name = sectionName
        ConcreteId = 0
        nameLong = MOD_Concrete.Rebars(3).Name
        nameTrans = MOD_Concrete.Rebars(1).Name
        SteelRebarId = 0
        Diameter = BinaryResources.GetDouble(87)
        Height = BinaryResources.GetDouble(60)
        Nlong = BinaryResources.GetFloat(14)
        Along = MOD_Concrete.Rebars(3).SteelArea
        Nbundle = 1
        Atrans = MOD_Concrete.Rebars(1).SteelArea
        Strans = BinaryResources.GetFloat(14)
        ' Both shear spacings default to twice Height, taken after Height has been set on the line
        ' above.
        ShearSpace = Height * 2
        ShearSpaceSecondary = ShearSpace
        '2. Initialize the parametrized concrete section
        ParametrizationConcreteSection()
    End Sub

#Region "Interface Class Functions"
    ''' <summary>
    ''' Clamps both material ids into the range 0 to the upper bound of the Project3D material
    ''' arrays; for example ConcreteId -2 becomes 0, and 9 becomes 4 when the array's upper bound is
    ''' 4.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        'fix any under/overbound indexes
        SteelRebarId = Math.Max(SteelRebarId, 0)
        ConcreteId = Math.Max(ConcreteId, 0)
        SteelRebarId = Math.Min(SteelRebarId, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, CountryLookup.Project3D.Concrete.GetUpperBound(0))

    End Function
    ''' <summary>
    ''' Only the lower bound is clamped here before the modulus is read from CountryLookup.Concrete.
    ''' </summary>
    Public Overrides Function getE()
        'fix any under/overbound indexes
        ConcreteId = Math.Max(ConcreteId, 0)
        Return CountryLookup.Concrete(ConcreteId).E
    End Function
    ''' <summary>
    ''' Starts from the gross circle inertia PI*D^4/64 and adds each positioned beam transformed by
    ''' the modular ratio Es/Ec, interior beams included; the result is also stored in Ieq.
    ''' </summary>
    Public Overrides Function getI(Optional factor As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)
        Ieq = PI * (Diameter ^ 4) / 64
        If hasSteelBeams = True Then
            Dim Ec As Single = CountryLookup.Project3D.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                Dim ES As Single = PositionedBeams(i - 1).SteelSection.E
                Dim Ixx As Single = PositionedBeams(i - 1).SteelSection.Ixx
                Dim Iyy As Single = PositionedBeams(i - 1).SteelSection.Iyy
                ' Rotation is stored in degrees and converted to radians here.
                Dim ang As Single = PositionedBeams(i - 1).SteelSection.Rotation / 360 * PI * 2
                Dim AA As Single = PositionedBeams(i - 1).SteelSection.A

                ' The first two terms give the beam inertia about the rotated axis and the last
                ' term is the parallel-axis shift; with Rotation 0 the bracket is Ixx + A*y^2,
                ' with 90 the cosine is -1 and it becomes Iyy + A*y^2.
                Ieq += ES / Ec * ((Ixx + Iyy) / 2 + (Ixx - Iyy) / 2 * Cos(2 * ang) + AA * PositionedBeams(i - 1).CentroidY ^ 2)
            Next
        End If
        Return Ieq
    End Function
    ''' <summary>
    ''' Circle area PI*D^2/4 plus Es/Ec times the area of each non-interior beam; for D = 1 and no
    ''' beams the result is about 0.785, also stored in Aeq.
    ''' </summary>
    Public Overrides Function getA(Optional flag1 As Boolean = False, Optional factor As Single = 1, Optional index As Integer = 0, Optional flag2 As Boolean = False)
        Aeq = PI * (Diameter ^ 2) / 4
        If hasSteelBeams Then
            Dim Ec As Single = CountryLookup.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior Then
                    Dim ES As Single = PositionedBeams(i - 1).SteelSection.E
                    Aeq += ES / Ec * PositionedBeams(i - 1).SteelSection.A
                End If

            Next
        End If
        Return Aeq
    End Function
    ''' <summary>
    ''' Adds concrete area times the concrete unit weight g to Steel(0).g times the area of every
    ''' beam, then divides by the product of Water.Height and ProjectInfo.v of the first design
    ''' section.
    ''' </summary>
    Public Function getMass()
        Dim M As Double = PI * (Diameter ^ 2) / 4 * CountryLookup.Concrete(ConcreteId).g
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                M += CountryLookup.Steel(0).g * PositionedBeams(i - 1).SteelSection.A
            Next
        End If
        Return M / (MOD_3D_Project.Project3D.DesignSections(0).Water.Height * MOD_3D_Project.Project3D.DesignSections(0).ProjectInfo.v)

    End Function
    ''' <summary>
    ''' Same filter as getA, but the steel area of each non-interior beam is added unscaled, without
    ''' the modular ratio.
    ''' </summary>
    Public Overrides Function getAbearing(Optional flag1 As Boolean = False, Optional factor As Single = 1, Optional index As Integer = 0, Optional flag2 As Boolean = False)
        Aeq = PI * (Diameter ^ 2) / 4
        If hasSteelBeams Then
            Dim Ec As Single = CountryLookup.Concrete(ConcreteId).E
            For i = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior Then
                    Aeq += PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If
        Return Aeq
    End Function

    Public Overrides Function getAbearingSoil(Optional flag As Boolean = False)
        Return 0
    End Function
    Public Overrides Function getOmega(Optional ByRef flag = False, Optional ByRef value1 = 0, Optional ByRef value2 = 0)
        Return 0
    End Function
    ''' <summary>
    ''' Each property is multiplied by its factor; the single inertia from getI is used for both
    ''' axes and getD for both depths, and the mass is scaled by areaFactor. Calling getA and getI
    ''' here refreshes Aeq and Ieq.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal id, ByVal areaFactor, ByVal depthFactor, ByVal modulusFactor, ByVal inertiaFactor, Optional isSide = False, Optional ByRef extra1 = 0, Optional ByRef extra2 = 1)
        Dim mySec As New ElasticSection
        mySec.inputElastic(id, areaFactor * getA, modulusFactor * getE, inertiaFactor * getI, inertiaFactor * getI, areaFactor * getMass, depthFactor * getD, depthFactor * getD)
        Return mySec
    End Function

    ''' <summary>
    ''' Returns 0 as soon as one non-interior beam is found; with no beams, or only interior ones,
    ''' the result is 1.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior Then Return 0
            Next
            Return 1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Largest of the diameter and the depth of each non-interior beam whose SteelSection.Type
    ''' converts to True, so beams of Type 0 never widen the result.
    ''' </summary>
    Public Overrides Function getD(Optional factor As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)
        Dim result As Double = Diameter
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior AndAlso PositionedBeams(i - 1).SteelSection.Type Then result = Math.Max(result, PositionedBeams(i - 1).SteelSection.D)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Same rule as getD, applied to the side depth.
    ''' </summary>
    Public Overrides Function getDside(Optional factor As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False)
        Dim result As Double = Diameter
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior AndAlso PositionedBeams(i - 1).SteelSection.Type Then result = Math.Max(result, PositionedBeams(i - 1).SteelSection.D)
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Compares the circle perimeter PI*D (1.885 for D = 0.6) with the perimeter of each
    ''' non-interior beam of nonzero Type and keeps the larger.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional factor As Single = 1, Optional index As Integer = 0, Optional flag As Boolean = False) As Object
        Dim perimeter As Single = PI * Diameter
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                If Not PositionedBeams(i - 1).IsInterior AndAlso PositionedBeams(i - 1).SteelSection.Type Then perimeter = Math.Max(perimeter, SteelBeamHelpers.steelBeamPerimeter(PositionedBeams(i - 1).SteelSection))
            Next
        End If
        Return perimeter
    End Function

    ''' <summary>
    ''' The constructor already builds a parametrized section from defaults, so every scalar is
    ''' copied over and the section is rebuilt at the end to match the copied values.
    ''' </summary>
    Public Overrides Function cloneMe()
        '1. Create Element
        Dim copy As New CircularConcreteSection(Name)

        '2. Copy the existing Element from the memory
        copy.SectionType = SectionType
        copy.Diameter = Diameter
        copy.Height = Height
        copy.hcClear = hcClear
        copy.ClearanceType = ClearanceType
        copy.Nlong = Nlong
        copy.Along = Along
        copy.Nbundle = Nbundle
        copy.Atrans = Atrans
        copy.Strans = Strans
        copy.ShearSpace = ShearSpace
        copy.ShearSpaceSecondary = ShearSpaceSecondary
        copy.nameLong = nameLong
        copy.nameTrans = nameTrans
        copy.ConcreteId = ConcreteId
        copy.SteelRebarId = SteelRebarId
        copy.hasUserDefinedReinforcement = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            For i = 1 To UserRebars.Count
                ' Layers and beams go through the copy helpers so the clone gets its own list
                ' entries rather than sharing them with this section.
                copy.UserRebars.Add(SectionModule.copyReinforcmentLayer(UserRebars(i - 1)))
            Next
        End If
        copy.hasSteelBeams = hasSteelBeams
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                copy.PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeams(i - 1)))
            Next
        End If
        ' The copy runs from this object's prestress into the clone's.
        Prestress.Copy(copy.Prestress)

        'fill the parametrized concrete section
        copy.ParametrizationConcreteSection()
        '3. Return the basic copy of the element
        Return copy
    End Function
    ''' <summary>
    ''' Returns the equivalent area from getA, which also refreshes Aeq.
    ''' </summary>
    Public Function getVolume(ByRef Lp) As Object
        Return getA()
    End Function

    ' Graphic Functions
    Public Overrides Sub DrawSection(ByRef canvas As PictureBox, ByRef g As Graphics, Optional Scale As Single = 1.0, Optional colortype As Integer = 0, Optional isObject As Boolean = False)
        GraphicsCircular.define(canvas, canvas.BackColor, False, 0)
        ' The bar diameter is recovered from the single-bar area Along before being handed to the
        ' drawing helper.
        GraphicsCircular.inputDrawdata(Diameter, Height, Nbundle, Nlong, Sqrt(Along * 4 / PI), Nbundle, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, UserRebars, Prestress)
        GraphicsCircular.rendering(g)
    End Sub
    Public Overrides Sub DrawSide(ByRef canvas As PictureBox, ByRef g As Graphics, ByRef BufferG As BufferedGraphics, Scale As Single, x As Single, y As Single, L As Single, beta As Single, wi As Single, Optional isObject As Boolean = False, Optional colortype As Integer = 0)
        GraphicsCircularSide.define(canvas, canvas.BackColor, True, BufferG)
        ' The diameter is multiplied by GeneralInfo.x before drawing the side view.
        GraphicsCircularSide.inputDrawdata(Diameter * MOD_3D_Project.GeneralInfo.x, Scale, x, wi, y, L, beta)
        GraphicsCircularSide.Draw()
    End Sub

#End Region

#Region "Properties"

#End Region

#Region "TCon Properties Functions"

    ''' <summary>
    ''' Writes one "Circle" element; rebar layers and beams follow as child elements after their
    ''' flags, and the prestress data closes the element.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
        x.WriteStartElement("Circle")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("SectionType", SectionType)
        x.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Name)
        x.WriteElementString("D", Diameter)
        x.WriteElementString("hc", Height)
        x.WriteElementString("Nlong", Nlong)
        x.WriteElementString("Along", Along)
        x.WriteElementString("Nbundle", Nbundle)
        x.WriteElementString("Atrans", Atrans)
        x.WriteElementString("Strans", Strans)
        x.WriteElementString("Ieq", Ieq)
        x.WriteElementString("Aeq", Aeq)
        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("SteelRebarId", SteelRebarId)
        x.WriteElementString("nameLong", nameLong)
        x.WriteElementString("nameTrans", nameTrans)
        ' ShearSpace is written under both "ShearSpaceV" and "ShearSpace"; ReadFromXML reads the
        ' value back from "ShearSpaceV".
        x.WriteElementString("ShearSpaceH", ShearSpaceSecondary)
        x.WriteElementString("ShearSpaceV", ShearSpace)
        x.WriteElementString("ShearSpace", ShearSpace)
        x.WriteElementString("ClearanceType", ClearanceType)
        x.WriteElementString("hcClear", hcClear)
        'User defined rebars information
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
        Prestress.WriteXML(x, "PrestressData")
        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Element text is assigned through VB's implicit conversions; elements with other names are
    ''' ignored, and a missing element leaves the current value, which is the constructor default on
    ''' a fresh object.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        For Each x As Xml.XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "Name" : Name = x.InnerText
                Case "D" : Diameter = x.InnerText
                Case "hc" : Height = x.InnerText
                Case "Nlong" : Nlong = x.InnerText
                Case "Along" : Along = x.InnerText
                Case "Nbundle" : Nbundle = x.InnerText
                Case "Atrans" : Atrans = x.InnerText
                Case "Strans" : Strans = x.InnerText
                Case "Ieq" : Ieq = x.InnerText
                Case "Aeq" : Aeq = x.InnerText
                Case "ConcreteId" : ConcreteId = x.InnerText
                Case "SteelRebarId" : SteelRebarId = x.InnerText
                Case "nameLong" : nameLong = x.InnerText
                Case "nameTrans" : nameTrans = x.InnerText
                Case "hasSteelBeams" : hasSteelBeams = x.InnerText
                Case "ShearSpaceH" : ShearSpaceSecondary = x.InnerText
                Case "ShearSpaceV" : ShearSpace = x.InnerText
                ' A new beam is appended and then filled in place from the node, so beams are
                ' added to whatever the list already holds; rebar layers below are handled the
                ' same way.
                Case "PositionedSteelBeam" : PositionedBeams.Add(New SectionModule.PositionedSteelBeam) : SteelBeamHelpers.ReadPositionedSteelBeamXML(PositionedBeams(PositionedBeams.Count - 1), x)
                Case "hasUserDefinedReinforcement" : hasUserDefinedReinforcement = x.InnerText
                Case "ReinforcementLayer" : UserRebars.Add(New SectionModule.ReinforcementLayer) : SteelBeamHelpers.ReadReinforcementLayerXML(x, UserRebars(UserRebars.Count - 1))
                Case "PrestressData" : Prestress.ReadXML(x.ChildNodes)
                Case "ClearanceType" : ClearanceType = x.InnerText
                Case "hcClear" : hcClear = x.InnerText
            End Select
        Next
        ' Rebuilds the parametrized section from the loaded values, which also clamps the material
        ' ids.
        ParametrizationConcreteSection()
    End Sub

    ' Instantiate the Parametrized Concrete Section
    Public Sub ParametrizationConcreteSection()
        ' Clamping runs first so the material indices copied into the new section are within the
        ' material arrays.
        CheckMaterialIndexes()
        SectionConcreteSection = New SectionModule.ConcreteSection(1)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = 4
        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.RebarMatIndex = SteelRebarId

        ' The section height is the circle diameter.
        SectionConcreteSection.Height = Diameter
        ' RStop is re-dimensioned to a single group that carries the whole longitudinal
        ' reinforcement.
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RStop(0).Bar.Diameter = Sqrt(4 * Along / PI)
        SectionConcreteSection.RStop(0).Bar.Name = nameLong
        SectionConcreteSection.RStop(0).Bar.SteelArea = Along
        SectionConcreteSection.RStop(0).Position2 = Nlong
        SectionConcreteSection.RStop(0).CentreCoord = Height
        SectionConcreteSection.RStop(0).Cclear = hcClear
        SectionConcreteSection.ClearanceType = ClearanceType
        ' The bottom group gets the same bar, count, centre coordinate and clearance as the top
        ' group.
        SectionConcreteSection.RSbot(0).Bar.Diameter = Sqrt(4 * Along / PI)
        SectionConcreteSection.RSbot(0).Bar.Name = nameLong
        SectionConcreteSection.RSbot(0).Bar.SteelArea = Along
        SectionConcreteSection.RSbot(0).Position2 = Nlong
        SectionConcreteSection.RSbot(0).CentreCoord = Height
        SectionConcreteSection.RSbot(0).Cclear = hcClear

        SectionConcreteSection.ShearRebar.SteelArea = Atrans
        SectionConcreteSection.ShearRebar.Name = nameTrans
        ' The shear bar diameter is derived from its area the same way as the longitudinal bar.
        SectionConcreteSection.ShearRebar.Diameter = Sqrt(4 * Atrans / PI)

        SectionConcreteSection.ShearSpacingVertical = ShearSpace
        SectionConcreteSection.ShearSpacingHorizontal = ShearSpaceSecondary
        SectionConcreteSection.UseUserRebars = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then

            ' The target list is cleared first so repeated parametrization does not duplicate
            ' layers.
            SectionConcreteSection.UserRebars.Clear()
            For i = 1 To UserRebars.Count
                SectionConcreteSection.UserRebars.Add(SectionModule.copyReinforcmentLayer(UserRebars(i - 1)))
            Next

        End If
        SectionConcreteSection.HasSteelBeams = hasSteelBeams
        If hasSteelBeams Then
            For i = 1 To PositionedBeams.Count
                SectionConcreteSection.SteelBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(PositionedBeams(i - 1)))
            Next
        End If
        ' Copies this section's prestress into the parametrized section.
        Prestress.Copy(SectionConcreteSection.Prestress)
    End Sub
    ' Copy the Parametrized Concrete from the user defined input
    Friend Sub ParametrizationFromConcreteSection(ByRef section As SectionModule.ConcreteSection)
        Name = section.Name
        Diameter = section.Height
        Height = section.RStop(0).CentreCoord
        Along = section.RStop(0).Bar.SteelArea
        Nlong = section.RStop(0).Position2
        nameLong = section.RStop(0).Bar.Name
        Atrans = section.ShearRebar.SteelArea
        nameTrans = section.ShearRebar.Name
        ConcreteId = section.ConcMatIndex
        SteelRebarId = section.RebarMatIndex
        ShearSpace = section.ShearSpacingVertical
        ShearSpaceSecondary = section.ShearSpacingHorizontal
        hcClear = section.RStop(0).Cclear
        ClearanceType = section.ClearanceType
        ' When called from ModifyUnits the argument is SectionConcreteSection itself.
        section.Copy(SectionConcreteSection)
        UserRebars.Clear()
        hasUserDefinedReinforcement = section.UseUserRebars
        ' A Nothing list on the source section leaves the local list empty rather than failing.
        If hasUserDefinedReinforcement AndAlso section.UserRebars IsNot Nothing Then
            For i = 1 To section.UserRebars.Count
                UserRebars.Add(SectionModule.copyReinforcmentLayer(section.UserRebars(i - 1)))
            Next
        End If
        PositionedBeams.Clear()
        hasSteelBeams = section.HasSteelBeams
        If hasSteelBeams AndAlso section.SteelBeams IsNot Nothing Then
            For i = 1 To section.SteelBeams.Count
                PositionedBeams.Add(SteelBeamHelpers.copyPositionedSteelBeam(section.SteelBeams(i - 1)))
            Next
        End If
        section.Prestress.Copy(Prestress)

    End Sub
#End Region

    ''' <summary>
    ''' Loads wizard values and takes the transverse bar from MOD_Concrete.Rebars(0); it does not
    ''' rebuild SectionConcreteSection, so the parametrized section keeps its old values until
    ''' ParametrizationConcreteSection runs.
    ''' </summary>
    Friend Sub WizardInput(sectionDiameter, cover, barArea, barCount, barName, concreteIndex, steelIndex)
        Diameter = sectionDiameter
        Height = cover
        Along = barArea
        Nlong = barCount
        nameLong = barName
        Atrans = MOD_Concrete.Rebars(0).SteelArea
        nameTrans = MOD_Concrete.Rebars(0).Name
        ConcreteId = concreteIndex
        SteelRebarId = steelIndex
        ' A count of one is stored as a user-defined layer holding a single bar at X1 = 0, Y1 = 0.
        If barCount = 1 Then
            hasUserDefinedReinforcement = True

            UserRebars.Clear()
            Dim myReinforcementLayer As New SectionModule.ReinforcementLayer
            myReinforcementLayer.X1 = 0
            myReinforcementLayer.Y1 = 0
            myReinforcementLayer.nBars = 1
            myReinforcementLayer.Bar.Diameter = Sqrt(4 * barArea / PI)
            myReinforcementLayer.Bar.Name = barName
            myReinforcementLayer.Bar.SteelArea = barArea
            UserRebars.Add(myReinforcementLayer)

        Else
            hasUserDefinedReinforcement = False
        End If
        ' Any beams already in PositionedBeams stay in the list, but the flag is cleared.
        hasSteelBeams = False
    End Sub
#Region "Detailed Section"
    ' Particularization Method
    Public Sub ParametrizationConcreteDetailedSection(ByVal Counter)
        DetailedSection = New SectionAnalysis.SectionState
        Dim PHI As Double = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)
        ' Material strengths are set on the section before the design values are passed and before
        ' the envelope is generated from them.
        SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        SectionConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(Counter))
        'Particularization of the Detail Section (Strong Axis)
        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0, True, True, True, 0, True, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        DetailedSection.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, SectionConcreteSection, SlabDesign.MaterialCodes(Counter), PHI, CountryLookup.Project3D.GeneralInfo, False, False, 0)
        ' Particularization of the Detail Section (Weak Axis)
        SectionConcreteSectionYY = New SectionModule.ConcreteSection(1)
        ' The weak-axis section is a copy, so the material steps below are repeated on it.
        SectionConcreteSection.Copy(SectionConcreteSectionYY)
        SectionConcreteSectionYY.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        SectionConcreteSectionYY.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(Counter))
        DetailedSectionYY = New SectionAnalysis.SectionState
        DetailedSectionYY.SetFromConcreteSection(SectionConcreteSectionYY, BinaryResources.GetDouble(12), True, True, True, 0, True, 2, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Dim check As Boolean = False
        ' check becomes True when any beam has a Type other than 0 or 5.
        If SectionConcreteSection.SteelBeams.Count > 0 AndAlso SectionConcreteSection.HasSteelBeams Then

            For Each bem In SectionConcreteSection.SteelBeams
                If bem.SteelSection.Type <> 0 And bem.SteelSection.Type <> 5 Then
                    check = True
                    Exit For
                End If
            Next
        End If
        ' In that case the weak-axis strains and capacities are copied from the strong-axis
        ' envelope instead of generating a second one.
        If check Then
            GeometryHelpers.Array_Copy(DetailedSection.Strains, DetailedSectionYY.Strains)
            GeometryHelpers.Array_Copy(DetailedSection.Capacities, DetailedSectionYY.Capacities)
        Else
            DetailedSectionYY.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, SectionConcreteSectionYY, SlabDesign.MaterialCodes(Counter), PHI, CountryLookup.Project3D.GeneralInfo, False, True, BinaryResources.GetDouble(12))
        End If
    End Sub
    ''' <summary>
    ''' An empty array is passed in and what Calculate_CombinedSTRChecks leaves in it is returned;
    ''' DetailedSection must exist first.
    ''' </summary>
    Public Function GetChecks(loads, factor)
        Dim checks(-1) As SlabDesign.ConcreteCheckResults
        DetailedSection.Calculate_CombinedSTRChecks(loads, checks, factor, True)
        Return checks
    End Function
    ''' <summary>
    ''' Same as GetChecks, run on the weak-axis state.
    ''' </summary>
    Public Function GetChecksYY(loads, factor)
        Dim checks(-1) As SlabDesign.ConcreteCheckResults
        DetailedSectionYY.Calculate_CombinedSTRChecks(loads, checks, factor, True)
        Return checks
    End Function
    ' Get the user defined input concrete section
    Public Function getConcreteSection()
        ' Only the material strengths, the height and the centre coordinate are refreshed from the
        ' current fields; other edits made since the last parametrization are not applied. The
        ' shared instance is returned, not a copy.
        SectionConcreteSection.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
        SectionConcreteSection.Height = Diameter
        SectionConcreteSection.RStop(0).CentreCoord = Height
        ' Under unit system 6 the height is rounded to six decimals.
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = 6 Then
            SectionConcreteSection.Height = Math.Round(SectionConcreteSection.Height, 6)
        End If
        Return SectionConcreteSection
    End Function
    ' Get the Detailed Section
    Public Function getDetailedSection()
        Return DetailedSection
    End Function
    Public Function getDetailedSectionYY()
        Return DetailedSectionYY
    End Function
#End Region

#Region "Change of Units"
    ''' <summary>
    ''' Units are converted on the parametrized section, and the scalars and lists are then pulled
    ''' back from it so both forms match.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(SectionConcreteSection)

    End Sub
#End Region


    ''' <summary>
    ''' Appends the beam and sets the flag; the parametrized section is not rebuilt here.
    ''' </summary>
    Friend Sub WizardInputSteel(ByRef beam As SteelBeamXml.SteelBeamSection, ByRef isInterior As Boolean)
        hasSteelBeams = True
        Dim positioned As New SectionModule.PositionedSteelBeam
        positioned.SteelSection = beam
        positioned.IsInterior = isInterior
        PositionedBeams.Add(positioned)
    End Sub


    ' Quick Summary for a specific section
    Function quickSummary(ByVal mode As Integer)
        If mode = 0 Then
            Return "Circular Diaphragm Wall"
        ElseIf mode = 1 Then

            ' Returns a different text code when beams are present and the flag is set.
            If hasSteelBeams And PositionedBeams.Count > 0 Then
                Dim sumvert As String = ""
                For i = 1 To PositionedBeams.Count
                    sumvert += vbCrLf & "SB: " & PositionedBeams(i - 1).SteelSection.DES
                Next
                Return "CL1009"
            Else
                Return "CL1632" 'C.Section only
            End If
        ElseIf mode = 2 Then
            Return "CL1633" ' Detailed Section
        ElseIf mode = 3 Then
            Dim summary As String = "D: " & Diameter & MOD_3D_Project.GeneralInfo.d
            If SectionConcreteSection IsNot Nothing Then
                Dim PercentageLong As Double = SectionConcreteSection.ReturnReinforcementPercent
                If PercentageLong > 0 Then
                    summary += vbCrLf & "SB: " & GeometryHelpers.ConfigTextSixteen & "CL1634" & Math.Round(PercentageLong, 2) & "CL1635"
                End If
            End If
            Return summary
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a three-row label/value table: embedded beams, concrete diameter with the
    ''' reinforcement ratio, and the bar description. For example D 0.8 with a ratio of 1.234 gives
    ''' "D: 0.8" plus the unit, then ", ρ=1.23%".
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional flag As Boolean = False, Optional ByRef value1 As Single = 0, Optional ByRef value2 As Single = 0)
        Dim summary(2, 1) As String
        summary(0, 0) = "Circular H.W."
        If hasSteelBeams And PositionedBeams.Count > 0 Then
            Dim sumvert As String = ""
            For i = 1 To PositionedBeams.Count
                sumvert += vbCrLf & "SB: " & PositionedBeams(i - 1).SteelSection.DES
            Next
            summary(0, 1) = "Embedded Beams:" & sumvert
        Else
            summary(0, 1) = "NO EMBEDDED BEAM"
        End If
        summary(1, 0) = "Concrete"
        summary(1, 1) = "D: " & Diameter & MOD_3D_Project.GeneralInfo.d
        If SectionConcreteSection IsNot Nothing Then
            Dim PercentageLong As Double = SectionConcreteSection.ReturnReinforcementPercent
            If PercentageLong > 0 Then
                summary(1, 1) = summary(1, 1) & ", SB: " & GeometryHelpers.ConfigTextSixteen & ", ρ=" & Math.Round(PercentageLong, 2) & "%"
            End If
        End If
        summary(2, 0) = "Reinf.Bars"
        ' The bar count and name are shown only when user-defined reinforcement is on; otherwise
        ' the value is "--".
        If hasUserDefinedReinforcement Then
            summary(2, 1) = Nlong & "ϕ" & nameLong
        Else
            summary(2, 1) = "--"
        End If
        Return summary
    End Function

#Region " 3D GRAPHICS"

    ''' <summary>
    ''' Builds the render buffers for one disk: solid and wire vertices rotated about the point x,
    ''' y, z, and indices offset by Dir, the position of this disk's first vertex in the shared
    ''' buffer. With hasSides the side triangles link this ring to the ring Points vertices earlier.
    ''' </summary>
    Public Function DrawSection3D(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal Dir As Object, ByVal hasSides As Object, ByVal Xr As Object, ByVal Yr As Object, ByVal Zr As Object, ByVal Scale As Object, Optional isObject As Object = 0)
        'initialize data
        Dim theVertexBuff As New SectionGraphicsStorage
        'Vertexes
        theVertexBuff.Sectionvertices = SectionVertices(x, y, z, Xr, Yr, Zr)
        ' The wire vertices are computed on a slightly larger circle so the outline sits outside
        ' the filled face.
        theVertexBuff.Wirevertices = SectionWireVertices(x, y, z, Xr, Yr, Zr, Scale)

        'indices
        theVertexBuff.Sectionindices = SectionIndices(Dir)
        theVertexBuff.Sectioncolors = SectionColors(isObject)
        theVertexBuff.Wireindices = WireIndices(Dir)
        theVertexBuff.Wirecolors = WireColors()
        If hasSides Then
            theVertexBuff.SideIndices = SideIndices(Dir)
            ' Side outline indices are set to an empty array, so no side wires are drawn.
            theVertexBuff.WireSideIndices = New Integer() {}
        End If
        theVertexBuff.renderingstyle = 1
        Return theVertexBuff
    End Function
    ''' <summary>
    ''' Places the ring points at angle i / N * 2 * PI on a circle whose radius is half the scaled
    ''' diameter, stores the centre in the last three entries, and then rotates every point about
    ''' the centre.
    ''' </summary>
    Public Function SectionVertices(ByVal x, y, z, Xr, Yr, Zr)
        Dim vertices(BinaryResources.GetInt(33) - 1) As Single
        ' R is the full scaled diameter, hence the R / 2 factor on the next lines.
        Dim R As Double = Diameter * MOD_3D_Project.GeneralInfo.x
        For i = 1 To BinaryResources.GetInt(77)
            vertices(3 * (i - 1)) = x + (R / 2) * Cos(i / BinaryResources.GetDouble(135) * 2 * PI)
            vertices(3 * (i - 1) + 1) = y + (R / 2) * Sin(i / BinaryResources.GetDouble(135) * 2 * PI)
            vertices(3 * (i - 1) + 2) = z
        Next
        vertices(BinaryResources.GetInt(843)) = x
        vertices(BinaryResources.GetInt(374)) = y
        vertices(BinaryResources.GetInt(461)) = z
        ' k is the vertex count; each vertex takes three consecutive entries x, y, z.
        Dim k As Double = vertices.Count / 3
        Dim i2 As Double = 1
        Do Until i2 > k
            rotatePoint(vertices(3 * (i2 - 1)), vertices(3 * (i2 - 1) + 1), vertices(3 * (i2 - 1) + 2), x, y, z, Xr, Yr, Zr)
            i2 = i2 + 1
        Loop
        Return vertices
    End Function
    ''' <summary>
    ''' Forms a triangle fan: each triangle joins the vertex at offset Dir + GetInt(77) with two
    ''' consecutive ring points, and the last triangle closes the ring back to point 0.
    ''' </summary>
    Public Function SectionIndices(ByVal Dir)
        Dim Indices(BinaryResources.GetInt(843) - 1) As Integer
        For i = 1 To BinaryResources.GetInt(43)
            Indices(3 * (i - 1)) = Dir + BinaryResources.GetInt(77)
            Indices(3 * (i - 1) + 1) = Dir + i - 1
            Indices(3 * (i - 1) + 2) = Dir + i
        Next
        Indices(BinaryResources.GetInt(1089)) = Dir + BinaryResources.GetInt(77)
        Indices(BinaryResources.GetInt(1088)) = Dir + BinaryResources.GetInt(43)
        Indices(BinaryResources.GetInt(1087)) = Dir + 0
        Return Indices
    End Function
    ''' <summary>
    ''' With isObject 0 every vertex gets a DarkGray colour varied by a sine of its index; otherwise
    ''' only the red channel varies, with a cosine, while green and blue are fixed.
    ''' </summary>
    Public Function SectionColors(ByVal isObject)
        Dim colors(BinaryResources.GetInt(33) - 1) As Single
        If isObject = 0 Then
            For i = 1 To BinaryResources.GetInt(78)
                colors(3 * i - 3) = System.Drawing.Color.DarkGray.R / BinaryResources.GetDouble(669) + Sin(i * PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
                colors(3 * i - 2) = System.Drawing.Color.DarkGray.G / BinaryResources.GetDouble(669) + Sin(i * PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
                colors(3 * i - 1) = System.Drawing.Color.DarkGray.B / BinaryResources.GetDouble(669) + Sin(i * PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(618)
            Next
        Else
            For i = 1 To BinaryResources.GetInt(78)
                colors(3 * i - 3) = BinaryResources.GetDouble(2) - Cos(i * 2 * PI / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(3 * i - 2) = BinaryResources.GetFloat(20)
                colors(3 * i - 1) = BinaryResources.GetFloat(20)
            Next
        End If

        Return colors
    End Function
    ''' <summary>
    ''' Each ring segment gives two triangles: points i-1 and i on this ring with the same points
    ''' Points vertices earlier on the previous ring; the last six entries close the gap between the
    ''' final segment and point 0.
    ''' </summary>
    Public Function SideIndices(ByVal Dir)
        Dim Indices(BinaryResources.GetInt(169) - 1) As Integer
        Dim Points As Integer = BinaryResources.GetInt(78)
        For i = 1 To BinaryResources.GetInt(43)
            Indices(6 * (i - 1)) = Dir + (i - 1)
            Indices(6 * (i - 1) + 1) = Dir + i
            Indices(6 * (i - 1) + 2) = Dir + i - 1 - Points
            Indices(6 * (i - 1) + 3) = Dir + i - 1 - Points
            Indices(6 * (i - 1) + 4) = Dir + i - Points
            Indices(6 * (i - 1) + 5) = Dir + i
        Next
        'Closing Triangles
        Indices(BinaryResources.GetInt(381)) = Dir + 0
        Indices(BinaryResources.GetInt(442)) = Dir + BinaryResources.GetInt(43)
        Indices(BinaryResources.GetInt(399)) = Dir + 0 - Points
        Indices(BinaryResources.GetInt(441)) = Dir + 0 - Points
        Indices(BinaryResources.GetInt(1360)) = Dir + BinaryResources.GetInt(43) - Points
        Indices(BinaryResources.GetInt(1361)) = Dir + BinaryResources.GetInt(43)
        Return Indices
    End Function
    ''' <summary>
    ''' Same layout as SectionVertices, with the diameter enlarged by Scale / 2 before halving.
    ''' </summary>
    Public Function SectionWireVertices(ByVal x, y, z, Xr, Yr, Zr, Scale)
        Dim vertices(BinaryResources.GetInt(33) - 1) As Single
        Dim R As Double = Diameter * MOD_3D_Project.GeneralInfo.x + Scale / 2
        For i = 1 To BinaryResources.GetInt(77)
            vertices(3 * (i - 1)) = x + (R / 2) * Cos(i / BinaryResources.GetDouble(135) * 2 * PI)
            vertices(3 * (i - 1) + 1) = y + (R / 2) * Sin(i / BinaryResources.GetDouble(135) * 2 * PI)
            vertices(3 * (i - 1) + 2) = z
        Next
        vertices(BinaryResources.GetInt(843)) = x
        vertices(BinaryResources.GetInt(374)) = y
        vertices(BinaryResources.GetInt(461)) = z
        Dim k As Double = vertices.Count / 3
        Dim i2 As Double = 1
        Do Until i2 > k
            rotatePoint(vertices(3 * (i2 - 1)), vertices(3 * (i2 - 1) + 1), vertices(3 * (i2 - 1) + 2), x, y, z, Xr, Yr, Zr)
            i2 = i2 + 1
        Loop
        Return vertices
    End Function
    ''' <summary>
    ''' Each pair of entries is one line segment between consecutive ring points, plus a closing
    ''' segment back to point 0.
    ''' </summary>
    Public Function WireIndices(ByVal Dir)
        Dim Indices(BinaryResources.GetInt(291) - 1) As Integer
        For i = 1 To BinaryResources.GetInt(43)
            Indices(2 * (i - 1)) = Dir + (i - 1)
            Indices(2 * (i - 1) + 1) = Dir + i
        Next
        Indices(BinaryResources.GetInt(288)) = Dir + 0
        Indices(BinaryResources.GetInt(286)) = Dir + BinaryResources.GetInt(43)
        Return Indices
    End Function
    Public Function WireColors()
        Dim colors(BinaryResources.GetInt(33) - 1) As Single
        For i = 1 To BinaryResources.GetInt(78)
            colors(3 * i - 3) = BinaryResources.GetFloat(20)
            colors(3 * i - 2) = BinaryResources.GetFloat(20)
            colors(3 * i - 1) = BinaryResources.GetFloat(20)
        Next
        Return colors
    End Function
    Public Function WireSideIndices(ByVal Dir)
        Dim Indices(BinaryResources.GetInt(291) - 1) As Integer
        For i = 1 To BinaryResources.GetInt(43)
            Indices(2 * (i - 1)) = Dir + (i - 1)
            Indices(2 * (i - 1) + 1) = Dir + i
        Next
        Indices(BinaryResources.GetInt(288)) = Dir + 0
        Indices(BinaryResources.GetInt(286)) = Dir + BinaryResources.GetInt(43)
        Return Indices
    End Function
    ''' <summary>
    ''' Moves the point so the origin is at x_o, y_o, z_o, rotates it in place by zr about Z, then
    ''' Xr about X, then yr about Y (radians), and moves it back. The order matters because these
    ''' rotations do not commute; a zero angle skips its step. For example zr = PI/2 turns the
    ''' offset (1, 0) into (0, 1).
    ''' </summary>
    Public Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal x_o, ByVal y_o, ByVal z_o, ByVal Xr, ByVal yr, ByVal zr)

        x = x - x_o
        y = y - y_o
        z = z - z_o

        Dim out_x As Single
        Dim out_y As Single

        If zr <> 0 Then
            out_x = x * Cos(zr) - y * Sin(zr)
            out_y = x * Sin(zr) + y * Cos(zr)
            x = out_x
            y = out_y
        End If

        Dim out_z As Single

        If Xr <> 0 Then
            out_y = y * Cos(Xr) - z * Sin(Xr)
            out_z = y * Sin(Xr) + z * Cos(Xr)
            z = out_z
            y = out_y
        End If

        If yr <> 0 Then
            out_z = z * Cos(yr) - x * Sin(yr)
            out_x = z * Sin(yr) + x * Cos(yr)
            x = out_x
            z = out_z
        End If
        'Shift Back

        x = x + x_o
        y = y + y_o
        z = z + z_o

    End Sub

#End Region

    ''' <summary>
    ''' Writes the materials and the circular section for the analysis model: lengths scale by
    ''' GeneralInfo.x, areas by its square and torsion constants by its fourth power. Material ids
    ''' run consecutively from materialId: outer concrete, inner concrete, rebar, then one per beam.
    ''' With materialId 10 and two beams the ids are 10 to 14 and materialId leaves as 15.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)

        Dim iMomFact As Double = (MOD_3D_Project.GeneralInfo.x) ^ 4
        Dim iAreaFact As Double = (MOD_3D_Project.GeneralInfo.x) ^ 2
        Dim iLengthFact As Double = MOD_3D_Project.GeneralInfo.x

        Dim Fact As Double
        ' Unit system 1 scales stresses by 1 / x^2; every other system uses GeneralInfo.s.
        If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
            Fact = 1 / (MOD_3D_Project.GeneralInfo.x) ^ 2
        Else
            Fact = MOD_3D_Project.GeneralInfo.s
        End If
        Dim FactFc As Double = Fact

        Dim AlongSS As Single = Along
        Dim nBarsSS As Single = Nlong

        Dim concreteOuter As New concPopovic
        concreteOuter.id = materialId
        concreteOuter.inputconcrete(CountryLookup.Concrete(ConcreteId).Fc * FactFc, BinaryResources.GetDouble(679), CountryLookup.Concrete(ConcreteId).E * Fact)
        concreteOuter.printmaterial(concreteOuter.id)

        Dim concreteInner As New concPopovic
        concreteInner.id = materialId + 1
        concreteInner.inputconcrete(CountryLookup.Concrete(ConcreteId).Fc * FactFc, BinaryResources.GetDouble(679), CountryLookup.Concrete(ConcreteId).E * Fact)
        concreteInner.printmaterial(concreteInner.id)

        Dim steel As New steel01
        steel.id = materialId + 2
        steel.inputsteel(CountryLookup.RebarSteel(SteelRebarId).Fc * FactFc, CountryLookup.RebarSteel(SteelRebarId).E * Fact)
        steel.printmaterial(steel.id)

        Dim circularSection As New concreteCirc
        ' The concrete materials, the rebar material, the scaled dimensions, the bar count and the
        ' scaled single-bar area go into one circular section.
        circularSection.inputConcreteCircular(concreteOuter.id, concreteInner.id, steel.id, Diameter * iLengthFact, Height * iLengthFact, nBarsSS, AlongSS * iAreaFact, CountryLookup.Concrete(ConcreteId).E * Fact)

        If hasSteelBeams Then

            For i = 1 To PositionedBeams.Count ' Adding I beam Material

                Dim mtl As SteelBeamXml.SteelBeamSection = PositionedBeams(i - 1).SteelSection

                Dim steel2 As New steel01
                ' Beam i gets id materialId + 2 + i, right after the rebar steel.
                steel2.id = materialId + 2 + i
                steel2.inputsteel(mtl.Fy * FactFc, mtl.E * Fact)
                steel2.printmaterial(steel2.id)

                ' Types 0, 1 and 2 add an I-beam, a pipe or a hollow section; any other type still
                ' receives a material but no geometry.
                If mtl.Type = 0 Then
                    circularSection.InputIbeam(steel2.id, mtl.bf * iLengthFact, mtl.D * iLengthFact, mtl.tw * iLengthFact, mtl.tf * iLengthFact, mtl.E * Fact, mtl.J * iMomFact)
                ElseIf mtl.Type = 1 Then
                    circularSection.InputPipe(steel2.id, mtl.D * iLengthFact, mtl.tP * iLengthFact, mtl.E * Fact)
                ElseIf mtl.Type = 2 Then
                    circularSection.InputHS(steel2.id, mtl.D * iLengthFact, mtl.D * iLengthFact, mtl.tP * iLengthFact, mtl.E * Fact)
                End If
            Next

        End If
        Dim GJ As Double
        ' GJ starts at zero, so this is the concrete modulus times the stress factor, divided by
        ' the resource constant, times the circle inertia PI*D^4/64.
        GJ += CountryLookup.Concrete(ConcreteId).E * Fact / BinaryResources.GetDouble(52) * (PI * Diameter ^ 4 / 64)

        circularSection.PrintSection(sectionId, GJ)
        ' The section id is recorded on the object and then advanced so the next section gets a
        ' new tag.
        OpenseesSectionid = sectionId
        sectionId += 1
        ' Update Section And Material Tags
        materialId += 3 + PositionedBeams.Count

    End Sub
    Public Sub adjustNumVertexes()

    End Sub

End Class
