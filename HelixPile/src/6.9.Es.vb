' Models a solid circular timber pile section. From one stored Diameter and a material index it
' derives area, inertia, perimeter, mass and depth, passes them to elastic and concrete-section
' objects, writes and reads them as XML, and builds 2D drawings and 3D vertex, index and color
' arrays. Most geometric getters share one pattern: when multiflag is set, the diameter is blended
' between Diameter and the D of CountryLookup.NonHelicalSections(extflag) by the factor t, and
' only then is the formula applied. getA, getAbearing and getI also cache their non-blended result
' in Aeq and Ieq, which ParametrizationConcreteSection, WriteToXML and ReadFromXML carry, so those
' values depend on which getters have already run. SectionConcreteSection is rebuilt from the
' fields on construction, cloning and XML load, while ModifyUnits copies values the other way,
' from it back into the fields.
Imports System.Xml

Friend Class CircularSection
    Inherits ParentSection

    ''' <summary>
    ''' Section type code from resources; it is written to XML and copied by cloneMe, but
    ''' ReadFromXML does not read it back.
    ''' </summary>
    Public SectionType As Integer = BinaryResources.GetInt(15)
    Public Diameter As Single
    ''' <summary>
    ''' Cached equivalent inertia and area, set only when getI, getA or getAbearing run, then
    ''' serialized and pushed into SectionConcreteSection.
    ''' </summary>
    Private Ieq As Single, Aeq As Single
    ''' <summary>
    ''' Index into CountryLookup.Project3D.StructuralMaterials, read by getE and getMass;
    ''' CheckMaterialIndexes keeps it from exceeding that array's upper bound.
    ''' </summary>
    Public TimberId As Integer
    ''' <summary>
    ''' Concrete-section view of this section, replaced by a new object on each
    ''' ParametrizationConcreteSection call; getConcreteSection returns this same instance unless
    ''' newapplication is set.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend ItemA As SectionAnalysis.SectionState
    Friend ItemB As SectionAnalysis.SectionState

    ''' <summary>
    ''' Takes Name from the argument and sets TimberId and Diameter from resources, then builds
    ''' SectionConcreteSection. No getter has run yet at this point, so the concrete section's Area
    ''' and inertias come from Aeq and Ieq as they stand, not from the default Diameter.
    ''' </summary>
    Sub New(ByVal sectionName)

        Name = sectionName
        TimberId = BinaryResources.GetInt(1)
        Diameter = BinaryResources.GetFloat(8)

        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' Lowers TimberId to the upper bound GetUpperBound reports for StructuralMaterials, so an
    ''' index past the end of the list moves to its last entry; smaller indexes are left as they
    ''' are.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()

        TimberId = Math.Min(TimberId, CountryLookup.Project3D.StructuralMaterials.GetUpperBound(BinaryResources.GetInt(1)))

    End Function

    Public Overrides Function getE()

        Return CountryLookup.Project3D.StructuralMaterials(TimberId).E

    End Function
    ''' <summary>
    ''' Ieq is recomputed from the non-blended Diameter on every call, even when the blended value
    ''' is returned. Blend example: Diameter 0.6, external D 0.3 and t 0.5 give DDI =
    ''' 0.5*(0.6-0.3)+0.3 = 0.45; t 1 gives Diameter and t 0 gives the external D.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal t As Single = 1,
                          Optional ByVal extflag As Integer = 0,
                          Optional ByVal multiflag As Boolean = False)

        Ieq = BinaryResources.GetDouble(10) * Diameter ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244)

        If multiflag Then
            Dim DDI As Single
            DDI = t * (Diameter - CountryLookup.NonHelicalSections(extflag).D) + CountryLookup.NonHelicalSections(extflag).D
            getI = BinaryResources.GetDouble(10) * DDI ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244)
        Else
            getI = Ieq

        End If

    End Function

    ''' <summary>
    ''' Same structure as getI but with the area expression; onlyconcrete is not used, and Aeq is
    ''' refreshed on every call whichever branch is taken.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal onlyconcrete As Boolean = False,
                                   Optional ByVal t As Single = 1,
                          Optional ByVal extflag As Integer = 0,
                          Optional ByVal multiflag As Boolean = False)


        Aeq = BinaryResources.GetDouble(10) * Diameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)

        If multiflag Then
            Dim DDI As Single

            DDI = t * (Diameter - CountryLookup.NonHelicalSections(extflag).D) + CountryLookup.NonHelicalSections(extflag).D

            getA = BinaryResources.GetDouble(10) * DDI ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
        Else
            getA = Aeq

        End If

    End Function

    ''' <summary>
    ''' Computes exactly what getA does, including the refresh of Aeq, so both return the same value
    ''' for the same arguments.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal onlyconcrete As Boolean = False,
                               Optional ByVal t As Single = 1,
                      Optional ByVal extflag As Integer = 0,
                      Optional ByVal multiflag As Boolean = False)


        Aeq = BinaryResources.GetDouble(10) * Diameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)

        If multiflag Then
            Dim DDI As Single

            DDI = t * (Diameter - CountryLookup.NonHelicalSections(extflag).D) + CountryLookup.NonHelicalSections(extflag).D

            getAbearing = BinaryResources.GetDouble(10) * DDI ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
        Else
            getAbearing = Aeq

        End If

    End Function
    Public Overrides Function getAbearingSoil(Optional ByVal onlyconcrete As Boolean = False)

        Return BinaryResources.GetInt(1)
    End Function

    ''' <summary>
    ''' The ByRef Object parameters make the comparison and the arithmetic late-bound. Only when
    ''' onlyconcrete is true is an angle computed: the Atan of the external section's D minus
    ''' Diameter, divided by a constant and by pitch scaled with MeterConversion, then multiplied by
    ''' another constant. In every other case a constant is returned.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef onlyconcrete As Object = False,
                                           Optional ByRef extflag As Object = 0,
                                           Optional ByRef pitch As Object = 0)

        If onlyconcrete Then
            getOmega = BinaryResources.GetDouble(194) * Math.Atan((CountryLookup.NonHelicalSections(extflag).D - Diameter) /
                                          BinaryResources.GetInt(3) / (MOD_3D_Project.GeneralInfo.MeterConversion * pitch))
        Else
            getOmega = BinaryResources.GetInt(1)
        End If

    End Function

    ''' <summary>
    ''' Builds an ElasticSection in which each property is multiplied by a caller factor: Aele
    ''' scales area and mass, Eele scales getE, Geele scales the inertia given in both inertia
    ''' slots, and iele scales getD and getDside. With multiflag false, every getter receives fixed
    ''' resource arguments, so the caller's t and extflag are ignored.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal lout As Object, ByVal Aele As Object, ByVal iele As Object, ByVal Eele As Object, ByVal Geele As Object, Optional ByVal multiflag As Object = False, Optional ByRef extflag As Object = 0, Optional ByRef t As Object = 1)


        Dim esec As New ElasticSection

        If multiflag Then
            ' The same getI value fills both inertia arguments, so the elastic section gets equal
            ' inertia about both axes.
            esec.inputElastic(lout, Aele * getA(BinaryResources.GetInt(1) <> 0, t, extflag, multiflag), Eele * getE(), Geele * getI(t, extflag, multiflag), Geele * getI(t, extflag, multiflag), Aele * getMass(), iele * getD(t, extflag, multiflag), iele * getDside(t, extflag, multiflag))
        Else
            esec.inputElastic(lout, Aele * getA(BinaryResources.GetInt(1) <> 0, BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0), Eele * getE(), Geele * getI(BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0), Geele * getI(BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0), Aele * getMass(), iele * getD(BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0), iele * getDside(BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0))
        End If

        Return esec

    End Function
    ''' <summary>
    ''' Multiplies the area expression on the non-blended Diameter by the material's g, then divides
    ''' by the product of Water.Height and ProjectInfo.v of a DesignSections entry. It does not
    ''' touch Aeq and ignores blending.
    ''' </summary>
    Public Function getMass()

        Return BinaryResources.GetDouble(10) * Diameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15) * CountryLookup.Project3D.StructuralMaterials(TimberId).g / (MOD_3D_Project.DesignSections(BinaryResources.GetInt(1)).Water.Height * MOD_3D_Project.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.v)

    End Function


    Public Overrides Function getExternalMaterial()

        Return BinaryResources.GetInt(3)

    End Function

    ''' <summary>
    ''' Depth read by getElasticSection and DrawSection: the blended diameter as Single when
    ''' multiflag is set, otherwise Diameter.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal t As Single = 1,
                           Optional ByVal extflag As Integer = 0,
                           Optional ByVal multiflag As Boolean = False)


        If multiflag Then
            getD = CSng(t * (Diameter - CountryLookup.NonHelicalSections(extflag).D) + CountryLookup.NonHelicalSections(extflag).D)

        Else
            getD = Diameter
        End If
    End Function


    ''' <summary>
    ''' Returns the same value as getD for the same arguments, since a circle has one width.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal t As Single = 1,
                           Optional ByVal extflag As Integer = 0,
                               Optional ByVal multiflag As Boolean = False)


        If multiflag Then
            getDside = CSng(t * (Diameter - CountryLookup.NonHelicalSections(extflag).D) + CountryLookup.NonHelicalSections(extflag).D)

        Else
            getDside = Diameter
        End If

    End Function
    ''' <summary>
    ''' Same blend as getDside, except that the external diameter comes from the supplied list
    ''' instead of CountryLookup.NonHelicalSections; the element's D is read late-bound and the list
    ''' is not changed.
    ''' </summary>
    Public Function getDsideWiz(ByRef nonhelsections As List(Of Object),
                        Optional ByVal t As Single = 1,
                           Optional ByVal extflag As Integer = 0,
                               Optional ByVal multiflag As Boolean = False)


        If multiflag Then
            getDsideWiz = CSng(t * (Diameter - nonhelsections(extflag).D) + nonhelsections(extflag).D)

        Else
            getDsideWiz = Diameter
        End If

    End Function
    ''' <summary>
    ''' Perimeter is a constant times the diameter; base is computed even when the blended branch
    ''' supplies the result.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional ByVal t As Single = 1,
                               Optional ByVal extflag As Integer = 0,
                                   Optional ByVal multiflag As Boolean = False) As Object


        Dim base As Single = BinaryResources.GetDouble(10) * Diameter


        If multiflag Then
            Dim ddext As Single = t * (Diameter - CountryLookup.NonHelicalSections(extflag).D) + CountryLookup.NonHelicalSections(extflag).D
            getPerimeter = BinaryResources.GetDouble(10) * ddext
        Else
            getPerimeter = base
        End If


    End Function


    ''' <summary>
    ''' Creates a fresh instance through the constructor, overwrites the three public values, and
    ''' then rebuilds its concrete section so it reflects the copied Diameter and TimberId instead
    ''' of the constructor defaults. Ieq and Aeq are private and are not copied, so the clone keeps
    ''' its own cached values until its getters run.
    ''' </summary>
    Public Overrides Function cloneMe() As Object

        Dim clonestep As New CircularSection(Name)

        With clonestep
            .SectionType = SectionType
            .Diameter = Diameter
            .TimberId = TimberId

            .ParametrizationConcreteSection()

        End With

        Return clonestep

    End Function
    ''' <summary>
    ''' Returns getA's value unchanged, so calling it also refreshes Aeq; onlyconcrete is not passed
    ''' on.
    ''' </summary>
    Public Function getVolume(ByVal onlyconcrete As Boolean,
                              Optional ByVal t As Single = 1,
                              Optional ByVal extflag As Integer = 0,
                              Optional ByVal multiflag As Boolean = False)


        getVolume = getA(BinaryResources.GetInt(1) <> 0, t, extflag, multiflag)

    End Function
    ''' <summary>
    ''' CircGraphics is reconfigured with the picture box and its back color on every call, then
    ''' given the diameter (blended when multiflag is set) and rendered onto myG.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef pic As PictureBox, ByRef myG As Graphics,
                                Optional ByVal t As Single = 1,
                               Optional ByVal extflag As Integer = 0,
                          Optional ByVal multiflag As Boolean = False)

        CircGraphics.define(pic, pic.BackColor, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1))

        If multiflag Then
            CircGraphics.inputDrawdata(getD(t, extflag, multiflag))
        Else
            CircGraphics.inputDrawdata(Diameter)
        End If

        CircGraphics.rendering(myG)

    End Sub
    ''' <summary>
    ''' Diameter is scaled by SectionFactor, and the angles are passed in Z, X, Y order. With
    ''' isextsec, the external section's A, scaled the same way, goes in as the last argument;
    ''' otherwise constants take its place and the flag before it differs.
    ''' </summary>
    Public Overrides Sub DrawSide(ByRef pic As PictureBox, ByRef myG As Graphics, ByRef prevG As BufferedGraphics, ByVal Xp As Single, ByVal Yp As Single, ByVal Zp As Single, ByVal angXS As Single, ByVal angYS As Single, ByVal angZS As Single, Optional ByVal isextsec As Boolean = False, Optional ByVal extflag As Integer = 0)

        CircSideGraphics.define(pic, pic.BackColor, BinaryResources.GetInt(0) <> 0, prevG)

        If isextsec Then

            CircSideGraphics.inputDrawdata(Xp, Yp, Zp, Diameter * MOD_3D_Project.GeneralInfo.SectionFactor, angZS, angXS, angYS, BinaryResources.GetInt(0) <> 0, CountryLookup.NonHelicalSections(extflag).A * MOD_3D_Project.GeneralInfo.SectionFactor)
        Else
            CircSideGraphics.inputDrawdata(Xp, Yp, Zp, Diameter * MOD_3D_Project.GeneralInfo.SectionFactor, angZS, angXS, angYS, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1))

        End If


        CircSideGraphics.Draw()

    End Sub
    ''' <summary>
    ''' Writes one Section element with an ID attribute. Numbers become text through implicit
    ''' conversion, and Ieq and Aeq are written as currently cached, so whether getI and getA have
    ''' run decides what is saved.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)

        x.WriteStartElement("Section")

        x.WriteAttributeString("ID", ID)

        x.WriteElementString("sectiontype", SectionType)

        'Units System to write
        x.WriteElementString("unitsystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("name", Name)

        x.WriteElementString("D", Diameter)
        x.WriteElementString("Ieq", Ieq)
        x.WriteElementString("Aeq", Aeq)
        x.WriteElementString("TimberId", TimberId)

        x.WriteEndElement()


    End Sub

    ''' <summary>
    ''' Matches child elements by local name and assigns their text to the typed fields through
    ''' implicit conversion. Other elements, including sectiontype and unitsystem, are ignored, and
    ''' a missing element leaves its field unchanged. The concrete section is rebuilt afterwards so
    ''' it picks up the loaded Ieq and Aeq.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As XmlNode)


        For Each subnode As XmlNode In xL.ChildNodes
            Select Case subnode.LocalName
                Case Is = "name"
                    Name = subnode.InnerText
                Case Is = "D"
                    Diameter = subnode.InnerText
                Case Is = "Ieq"
                    Ieq = subnode.InnerText
                Case Is = "Aeq"
                    Aeq = subnode.InnerText
                Case Is = "TimberId"
                    TimberId = subnode.InnerText

            End Select

        Next

        ParametrizationConcreteSection()

    End Sub
    ''' <summary>
    ''' Creates a new concrete section carrying Name, TimberId, Diameter as Height and the cached
    ''' Aeq and Ieq; the Y inertia is set equal to the X inertia.
    ''' </summary>
    Overloads Sub ParametrizationConcreteSection()

        SectionConcreteSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(0))

        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = BinaryResources.GetInt(21)

        SectionConcreteSection.TimberMatIndex = TimberId


        SectionConcreteSection.Height = Diameter


        SectionConcreteSection.Area = Aeq
        SectionConcreteSection.MomentOfInertiaX = Ieq
        SectionConcreteSection.InertiaY = SectionConcreteSection.MomentOfInertiaX

    End Sub

    ''' <summary>
    ''' Copies Name, Height and TimberMatIndex back into the fields; Ieq and Aeq keep their current
    ''' values.
    ''' </summary>
    Friend Overloads Sub ParametrizationFromConcreteSection(ByRef cSec As SectionModule.ConcreteSection)
        Name = cSec.Name
        Diameter = cSec.Height
        TimberId = cSec.TimberMatIndex

    End Sub


    Friend Overloads Sub WizardInput(ByVal A As Object, ByVal Iy As Object, ByVal Iz As Object)
    End Sub
    ''' <summary>
    ''' When newapplication is set, a new ConcreteSection is passed to Copy on the stored section,
    ''' and the result of RescaleSection on it with multiscalevariable is returned. Otherwise the
    ''' stored instance itself is returned, so any change the caller makes to it affects this
    ''' section.
    ''' </summary>
    Overloads Function getConcreteSection(Optional ByVal newapplication As Object = False,
                                          Optional ByVal multiscalevariable As Object = 1)

        If newapplication Then

            Dim newSection As New SectionModule.ConcreteSection(BinaryResources.GetInt(0))
            SectionConcreteSection.Copy(newSection)

            newSection = newSection.RescaleSection(multiscalevariable, BinaryResources.GetInt(1) <> 0)

            Return newSection
        Else


            Return SectionConcreteSection
        End If

    End Function
    ''' <summary>
    ''' Converts the concrete section's units first, then pulls Name, Diameter and TimberId back
    ''' from it, so Diameter takes whatever Height the conversion produced; Ieq and Aeq are not
    ''' updated here.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

        SectionConcreteSection.ModifyUnits(U, DoRound)

        ParametrizationFromConcreteSection(SectionConcreteSection)

    End Sub
    ''' <summary>
    ''' Chooses a short label by opt: opt 0 and opt equal to GetInt(0) give the same prefix, and
    ''' only the GetInt(2) case appends Diameter and the project length unit.
    ''' </summary>
    Public Function quickSummary(ByVal opt As Integer)

        Dim txt As String

        If opt = 0 Then
            txt = "Es:"
        ElseIf opt = BinaryResources.GetInt(0) Then
            txt = "Es:"

        ElseIf opt = BinaryResources.GetInt(3) Then
            txt = "Wa:"

        ElseIf opt = BinaryResources.GetInt(2) Then
            txt = "Es:" & Diameter & MOD_3D_Project.GeneralInfo.LengthUnit
        End If


        Return txt

    End Function
#Region "GRAPHICS"
    Public Overrides Function getSectionDescription(Optional ByVal side As Boolean = False, Optional ByRef t As Single = 0, Optional ByRef extflag As Single = 0)
        Dim Labels(BinaryResources.GetInt(2) - 1, BinaryResources.GetInt(3) - 1) As String

        Labels(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Δ"

    End Function

    ''' <summary>
    ''' Drawing helpers owned by this instance and reused by DrawSection and DrawSide, which
    ''' reconfigure them on each call.
    ''' </summary>
    Public CircGraphics As New GraphicsTimberCirc
    Public CircSideGraphics As New GraphicsTimberCircSide

    ''' <summary>
    ''' Buffer sizes for the 3D arrays. numVertex matches the vertex and color arrays, numIndices
    ''' the SectionIndices array, numSideNdices the SideIndices array, and the two wire counts the
    ''' two wire index arrays, so resizing a builder means changing its count here.
    ''' </summary>
    Public numVertex As Integer = BinaryResources.GetInt(33)
    Public numIndices As Integer = BinaryResources.GetInt(843)
    Public numSideNdices As Integer = BinaryResources.GetInt(169)
    Public numWireIndices As Integer = BinaryResources.GetInt(291)
    Public numWireSideIndices As Integer = BinaryResources.GetInt(291)

    ''' <summary>
    ''' Fills one SectionGraphicsStorage with face and wire vertices around the master point,
    ''' rotated by the pile angles, the wire ring radius changed by Sp. Index arrays are offset by
    ''' SectionIndexFirst so they address this section's vertices at that position, and Cp selects
    ''' the colors. Side faces and side wires, which link this ring to one indY vertices earlier,
    ''' are added only when definedPile is true.
    ''' </summary>
    Function DrawSection3D(ByVal MasterX, ByVal MasterY, ByVal MasterZ, ByVal SectionIndexFirst, ByVal definedPile, ByVal angXp, ByVal angYp, ByVal angZp, ByVal Sp, Optional ByVal Cp = 0)

        Dim gr As New SectionGraphicsStorage
        'SectionVertices
        gr.Sectionvertices = SectionVertices(MasterX, MasterY, MasterZ,
                                             angXp, angYp, angZp)

        gr.Wirevertices = SectionWireVertices(MasterX, MasterY, MasterZ,
                                             angXp, angYp, angZp, Sp)
        'SectionIndices
        gr.Sectionindices = SectionIndices(SectionIndexFirst)

        'SectionColors
        gr.Sectioncolors = SectionColors(Cp)

        gr.Wireindices = WireIndices(SectionIndexFirst)

        gr.Wirecolors = WireColors()

        If definedPile Then

            gr.SideIndices = SideIndices(SectionIndexFirst)
            gr.WireSideIndices = WireSideIndices(SectionIndexFirst)

        End If

        gr.renderingstyle = BinaryResources.GetInt(0)

        Return gr

    End Function

    ''' <summary>
    ''' The first loop puts ring points at the scaled diameter around (x, y) at height z, with an
    ''' angle that grows linearly with k; x gets the cosine term, y the sine term, and z is left
    ''' flat. The three assignments after it put the centre point into fixed slots.
    ''' </summary>
    Function SectionVertices(ByVal x, ByVal y, ByVal z,
                             ByVal angXp, ByVal angYp, ByVal angZp)

        Dim vertices(BinaryResources.GetInt(33) - 1) As System.Single

        Dim ddleng As Double = Diameter * MOD_3D_Project.GeneralInfo.SectionFactor

        For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)

            vertices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0))) = x + ddleng / BinaryResources.GetDouble(11) * Math.Cos(k / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = y + ddleng / BinaryResources.GetDouble(11) * Math.Sin(k / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = z

        Next
        vertices(BinaryResources.GetInt(843)) = x
        vertices(BinaryResources.GetInt(374)) = y
        vertices(BinaryResources.GetInt(461)) = z


        ' The second loop walks the array point by point with a stride and offsets from
        ' BinaryResources and rotates each point about (x, y, z). The Double subscripts are
        ' converted to Integer implicitly when indexing, and the centre point equals the pivot, so
        ' it does not move.
        For i = BinaryResources.GetDouble(9) To vertices.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)

            Call rotatePoint(
                        vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9))),
                        vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)),
                        vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)),
                        x, y, z, angXp, angYp, angZp)
        Next


        Return vertices

    End Function
    ''' <summary>
    ''' Each loop step writes one triangle: the fixed vertex ind + GetInt(77) followed by two
    ''' consecutive ring vertices. The assignments after the loop write a final triangle from that
    ''' vertex to the last loop vertex ind + GetInt(43) and to ind + GetInt(1).
    ''' </summary>
    Function SectionIndices(ByVal ind As Object)

        Dim indices(BinaryResources.GetInt(843) - 1) As System.Int32

        For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)

            indices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0))) = ind + BinaryResources.GetInt(77)
            indices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = ind + k - BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = ind + k

        Next

        indices(BinaryResources.GetInt(1089)) = ind + BinaryResources.GetInt(77)
        indices(BinaryResources.GetInt(1088)) = ind + BinaryResources.GetInt(43)
        indices(BinaryResources.GetInt(1087)) = ind + BinaryResources.GetInt(1)


        Return indices


    End Function


    ''' <summary>
    ''' When Cp equals GetInt(1), each vertex gets SandyBrown's channels divided by a constant and
    ''' shifted by a cosine term in i, so the shade varies around the ring. Otherwise only the first
    ''' channel varies and the other two take one fixed value.
    ''' </summary>
    Function SectionColors(ByVal Cp)

        Dim Colors(BinaryResources.GetInt(33) - 1) As System.Single
        If Cp = BinaryResources.GetInt(1) Then

            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(78) Step BinaryResources.GetInt(0)

                Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = System.Drawing.Color.SandyBrown.R / BinaryResources.GetDouble(669) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = System.Drawing.Color.SandyBrown.G / BinaryResources.GetDouble(669) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = System.Drawing.Color.SandyBrown.B / BinaryResources.GetDouble(669) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)

            Next


        Else
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(78) Step BinaryResources.GetInt(0)

                Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetFloat(20)

            Next

        End If

        Return Colors

    End Function


    ''' <summary>
    ''' Links this ring to the ring indY vertices earlier. Each step writes six entries that pair
    ''' ring vertices k-… and k with the same vertices minus indY, forming a band between the two
    ''' rings; the assignments after the loop write the final six entries.
    ''' </summary>
    Function SideIndices(ByVal ind As Object)

        Dim indices(BinaryResources.GetInt(169) - 1) As System.Int32

        Dim indY = BinaryResources.GetInt(78)

        For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)

            indices(BinaryResources.GetInt(17) * (k - BinaryResources.GetInt(0))) = ind + (k - BinaryResources.GetInt(0))
            indices(BinaryResources.GetInt(17) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = ind + k
            indices(BinaryResources.GetInt(17) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = ind + k - BinaryResources.GetInt(0) - indY
            indices(BinaryResources.GetInt(17) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = ind + k - BinaryResources.GetInt(0) - indY

            indices(BinaryResources.GetInt(17) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = ind + k - indY
            indices(BinaryResources.GetInt(17) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(16)) = ind + k


        Next

        indices(BinaryResources.GetInt(381)) = ind + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(442)) = ind + BinaryResources.GetInt(43)
        indices(BinaryResources.GetInt(399)) = ind + BinaryResources.GetInt(1) - indY
        indices(BinaryResources.GetInt(441)) = ind + BinaryResources.GetInt(1) - indY

        indices(BinaryResources.GetInt(1360)) = ind + BinaryResources.GetInt(43) - indY
        indices(BinaryResources.GetInt(1361)) = ind + BinaryResources.GetInt(43)

        Return indices


    End Function
    ''' <summary>
    ''' Same as SectionVertices except that Sp divided by a constant is added to the scaled
    ''' diameter, so the wire ring's radius differs from the face by that amount.
    ''' </summary>
    Function SectionWireVertices(ByVal x, ByVal y, ByVal z,
                             ByVal angXp, ByVal angYp, ByVal angZp, ByVal Sp)


        Dim vertices(BinaryResources.GetInt(33) - 1) As System.Single

        Dim ddleng As Double = Diameter * MOD_3D_Project.GeneralInfo.SectionFactor + Sp / BinaryResources.GetInt(3)

        For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)

            vertices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0))) = x + ddleng / BinaryResources.GetDouble(11) * Math.Cos(k / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = y + ddleng / BinaryResources.GetDouble(11) * Math.Sin(k / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = z

        Next
        vertices(BinaryResources.GetInt(843)) = x
        vertices(BinaryResources.GetInt(374)) = y
        vertices(BinaryResources.GetInt(461)) = z


        For i = BinaryResources.GetDouble(9) To vertices.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)

            Call rotatePoint(
                        vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9))),
                        vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)),
                        vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)),
                        x, y, z, angXp, angYp, angZp)
        Next


        Return vertices

    End Function

    ''' <summary>
    ''' Each step writes a pair of indices for consecutive ring vertices, giving line segments; the
    ''' two assignments after the loop join ind + GetInt(1) with the last loop vertex ind +
    ''' GetInt(43).
    ''' </summary>
    Function WireIndices(ByVal ind As Object)

        Dim indices(BinaryResources.GetInt(291) - 1) As System.Int32

        For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)

            indices(BinaryResources.GetInt(3) * (k - BinaryResources.GetInt(0))) = ind + (k - BinaryResources.GetInt(0))
            indices(BinaryResources.GetInt(3) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = ind + k
        Next

        indices(BinaryResources.GetInt(288)) = ind + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(286)) = ind + BinaryResources.GetInt(43)

        Return indices


    End Function

    ''' <summary>
    ''' Every wire vertex gets the same value in all three channels.
    ''' </summary>
    Function WireColors()

        Dim Colors(BinaryResources.GetInt(33) - 1) As System.Single

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(78) Step BinaryResources.GetInt(0)
            Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetFloat(20)
            Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
            Colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetFloat(20)
        Next

        Return Colors

    End Function


    ''' <summary>
    ''' Uses exactly the same index pattern as WireIndices.
    ''' </summary>
    Function WireSideIndices(ByVal ind As Object)

        Dim indices(BinaryResources.GetInt(291) - 1) As System.Int32


        For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)

            indices(BinaryResources.GetInt(3) * (k - BinaryResources.GetInt(0))) = ind + (k - BinaryResources.GetInt(0))
            indices(BinaryResources.GetInt(3) * (k - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = ind + k

        Next

        indices(BinaryResources.GetInt(288)) = ind + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(286)) = ind + BinaryResources.GetInt(43)

        Return indices


    End Function

    ''' <summary>
    ''' Rotates a point in place about the pivot (Px, Py, Pz). The point is translated so the pivot
    ''' is at the origin, turned about Z, then X, then Y, and translated back. The order matters
    ''' because rotations about different axes do not commute, and the pivot itself never moves.
    ''' </summary>
    Public Shadows Sub rotatePoint(ByRef mainPx As Object, ByRef mainPy As Object, ByRef mainPz As Object, ByVal Px As Object, ByVal Py As Object, ByVal Pz As Object,
                           ByVal xo As Object, ByVal yo As Object, ByVal zo As Object)


        ' Each rotation keeps both new coordinates in temporaries before overwriting either one,
        ' because each formula needs the old values.
        Dim temp_x As Single, temp_y As Single, temp_z As Single

        'TRANSLATION
        mainPx -= Px
        mainPy -= Py
        mainPz -= Pz

        'ROTATIONS

        If zo <> BinaryResources.GetInt(1) Then
            ' Each rotation is skipped when its angle equals GetInt(1). The Z rotation by π/2
            ' turns (1, 0, 0) about the origin into (0, 1, 0): temp_x = 1·cos − 0·sin = 0 and
            ' temp_y = 1·sin + 0·cos = 1.
            temp_x = mainPx * Math.Cos(zo) -
                                mainPy * Math.Sin(zo)
            temp_y = mainPx * Math.Sin(zo) +
                                mainPy * Math.Cos(zo)

            mainPx = (temp_x)
            mainPy = (temp_y)
        End If

        If xo <> BinaryResources.GetInt(1) Then

            temp_y = mainPy * Math.Cos(xo) -
                                mainPz * Math.Sin(xo)
            temp_z = mainPy * Math.Sin(xo) +
                                mainPz * Math.Cos(xo)

            mainPz = (temp_z)
            mainPy = (temp_y)
        End If

        If yo <> BinaryResources.GetInt(1) Then
            temp_z = mainPz * Math.Cos(yo) -
                               mainPx * Math.Sin(yo)
            temp_x = mainPz * Math.Sin(yo) +
                                mainPx * Math.Cos(yo)
            mainPx = (temp_x)
            mainPz = (temp_z)
        End If

        mainPx += Px
        mainPy += Py
        mainPz += Pz

    End Sub

    Public Shadows Sub adjustNumVertexes()


    End Sub

#End Region

End Class
