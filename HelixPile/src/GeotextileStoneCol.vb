' Models a circular column section for the structural and drawing code. Area, inertia, perimeter,
' mass and elastic properties are derived from Diameter, and for non-prismatic runs the diameter
' is interpolated linearly against a previous section. Stiffness and unit weight come from the
' shared project, looked up through SectionId and the zone's soil index. A ConcreteSection
' counterpart mirrors Name, Diameter, SectionId and the cached Aeq and Ieq; it is rebuilt after
' construction, cloning and XML reading, while unit conversion copies values back the other way.
' The 3D region builds rotated ring meshes whose indices are offset by a caller-supplied vertexId.
Imports System.Xml
Imports HelixCloud

Public Class GeotextileStoneCol
    Inherits ParentSection
    Public SectionType As Integer = NumericConstants.GetInt(15)
    Public Diameter As Single
    ''' <summary>
    ''' Cache of the last moment of inertia computed by getI; written to XML and copied into the
    ''' concrete section as both inertias.
    ''' </summary>
    Dim Ieq As Single
    ''' <summary>
    ''' Cache of the last area computed by getA or getAbearing; written to XML and copied into
    ''' ConcreteSection.Area.
    ''' </summary>
    Dim Aeq As Single
    ''' <summary>
    ''' Index into Project3D.StoneColumnSections, used by getE and getMass for the soil lookup and
    ''' mirrored as the concrete section's TimberMatIndex.
    ''' </summary>
    Public SectionId As Integer
    ' now for the concrete section 

    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend SectionNodeA As SectionAnalysis.SectionState
    Friend SectionNodeB As SectionAnalysis.SectionState

    Public SectionGraphics As New GraphicsTimberCirc
    Public SideGraphics As New GraphicsTimberCircSide
    ''' <summary>
    ''' Length of every vertex and color array built in the 3D region, so the fixed slots written
    ''' there must stay inside it.
    ''' </summary>
    Public numVertex As Integer = NumericConstants.GetInt(33)
    Public numIndices As Integer = NumericConstants.GetInt(843)
    Public numSideNdices As Integer = NumericConstants.GetInt(169)
    Public numWireIndices As Integer = NumericConstants.GetInt(291)
    Public numWireSideIndices As Integer = NumericConstants.GetInt(291)
    ''' <summary>
    ''' Diameter is assigned before ParametrizationConcreteSection so that the concrete section's
    ''' Height starts from this default and not from zero.
    ''' </summary>
    Sub New(name)
        Me.Name = name
        Me.SectionId = NumericConstants.GetInt(1)
        Diameter = NumericConstants.GetFloat(8)
        ParametrizationConcreteSection()
    End Sub
    ''' <summary>
    ''' Clamps only the upper end: SectionId is lowered to the list count minus a constant, and a
    ''' negative id is left as it is.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        SectionId = Math.Min(SectionId, MOD_3D_Project.Project3D.StoneColumnSections.Count - NumericConstants.GetInt(0))
    End Function

    Public Overrides Function getE()
        ' Follows a chain of lookups: the project's entry at this SectionId, its zone's stage
        ' properties at a fixed stage index, and that stage's soil index, which then selects a
        ' Sleeves entry whose ElasticModulus is returned.
        Dim soilindex As Integer = MOD_3D_Project.Project3D.StoneColumnSections(SectionId).Zone.StageProperties(NumericConstants.GetInt(1)).SoilIndex
        Return MOD_3D_Project.Project3D.Sleeves(soilindex).ElasticModulus
    End Function
    Public Overrides Function getI(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        ' Ieq is refreshed from the full Diameter on every call, even when the interpolated branch
        ' returns a different value, so the cache always reflects the prismatic section.
        Ieq = NumericConstants.GetDouble(10) * Diameter ^ NumericConstants.GetDouble(15) / NumericConstants.GetDouble(244)
        If isNonPrismatic Then
            ' Linear interpolation between the previous section's diameter scaled by GeneralInfo.z
            ' (percentage 0) and this Diameter (percentage 1). For example, Diameter 0.6, a scaled
            ' previous diameter of 0.4 and percentage 0.5 give 0.5*(0.6-0.4)+0.4 = 0.5.
            Dim d3 As Single = percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z
            Return NumericConstants.GetDouble(10) * d3 ^ NumericConstants.GetDouble(15) / NumericConstants.GetDouble(244)
        End If
        Return Ieq
    End Function
    Public Overrides Function getA(Optional Isplugged As Boolean = False, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        ' Same form as getI with a different exponent and divisor; Aeq is overwritten from the
        ' full Diameter before any interpolation.
        Aeq = NumericConstants.GetDouble(10) * Diameter ^ NumericConstants.GetDouble(11) / NumericConstants.GetDouble(15)
        If isNonPrismatic Then
            Dim d3 As Single = percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z
            Return NumericConstants.GetDouble(10) * d3 ^ NumericConstants.GetDouble(11) / NumericConstants.GetDouble(15)
        End If
        Return Aeq
    End Function
    Public Overrides Function getAbearing(Optional Isplugged As Boolean = False, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        ' Computes the same area as getA and also overwrites the shared Aeq cache, so calling
        ' either method updates what the XML and concrete section later pick up.
        Aeq = NumericConstants.GetDouble(10) * Diameter ^ NumericConstants.GetDouble(11) / NumericConstants.GetDouble(15)
        If isNonPrismatic Then
            Dim d3 As Single = percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z
            Return NumericConstants.GetDouble(10) * d3 ^ NumericConstants.GetDouble(11) / NumericConstants.GetDouble(15)
        End If
        Return Aeq
    End Function

    ''' <summary>
    ''' For a tapered run, returns a constant times the arctangent of the diameter change (scaled
    ''' previous diameter minus this one), divided by a constant and by the scaled length
    ''' GeneralInfo().z*Li. This gives the wall angle over that length. Otherwise it returns a
    ''' constant.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef tampered = False, Optional ByRef previousSectionid = 0, Optional ByRef Li = 0)
        If tampered Then
            Return NumericConstants.GetDouble(194) * Math.Atan((MOD_3D_Project.Project3D.StoneColumnSections(previousSectionid).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z - Diameter) / NumericConstants.GetDouble(11) / (MOD_3D_Project.GeneralInfo().z * Li))
        Else
            Return NumericConstants.GetInt(1)
        End If
    End Function

    ''' <summary>
    ''' Packs area, modulus, the same inertia for both bending axes, mass and the two widths into
    ''' one ElasticSection. Each value is multiplied by its caller-supplied scale factor, and mass
    ''' uses scaleA.
    ''' </summary>
    Public Overrides Function getElasticSection(id, scaleA, scaleX, scaleE, scaleI, Optional istapered = False, Optional ByRef previoussectionid = 0, Optional ByRef percentage = 1)

        Dim elasticSection As New ElasticSection
        If istapered Then
            ' The tapered call passes percentage and previoussectionid to every geometric getter,
            ' so all values are taken at the same position along the run; getMass takes no such
            ' arguments and always uses the full diameter.
            elasticSection.inputElastic(id, scaleA * getA(1, percentage, previoussectionid, istapered), scaleE * getE(), scaleI * getI(percentage, previoussectionid, istapered), scaleI * getI(percentage, previoussectionid, istapered), scaleA * getMass(), scaleX * getD(percentage, previoussectionid, istapered), scaleX * getDside(percentage, previoussectionid, istapered))

        Else

            elasticSection.inputElastic(id, scaleA * getA(1), scaleE * getE(), scaleI * getI(), scaleI * getI(), scaleA * getMass(), scaleX * getD(), scaleX * getDside())
        End If
        Return elasticSection

    End Function
    Function getMass()
        ' Area from Diameter scaled by GeneralInfo.z, times the total unit weight of the soil
        ' reached through this section's zone, in the same way as getE.
        Dim v = NumericConstants.GetDouble(10) * ((Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) ^ NumericConstants.GetDouble(11) / NumericConstants.GetDouble(15)) * MOD_3D_Project.Project3D.Sleeves(MOD_3D_Project.Project3D.StoneColumnSections(SectionId).Zone.StageProperties(NumericConstants.GetInt(1)).SoilIndex).UnitWeightTotal
        ' VB's / is floating division, so a zero water height gives an infinite or NaN result
        ' rather than an exception.
        Return v / MOD_3D_Project.DesignSections(NumericConstants.GetInt(1)).Water.Height
    End Function
    Public Overrides Function getExternalMaterial()
        Return NumericConstants.GetInt(3)
    End Function
    ''' <summary>
    ''' Returns the interpolated diameter for non-prismatic runs and the stored Diameter otherwise;
    ''' getDside and getDsideWiz compute the same value.
    ''' </summary>
    Public Overrides Function getD(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

        If isNonPrismatic Then
            Return CSng(percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z)
        End If
        Return Diameter
    End Function
    Public Overrides Function getDside(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional ISNONPRISMATIC As Boolean = False)

        If ISNONPRISMATIC Then
            Return CSng(percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z)
        End If
        Return Diameter
    End Function
    Public Function getDsideWiz(ByRef nonhelicalsections As List(Of Object), Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional ISNONPRISMATIC As Boolean = False)

        If ISNONPRISMATIC Then
            Return CSng(percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z)
        End If
        Return Diameter
    End Function
    Public Overrides Function getPerimeter(Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        ' The perimeter is a constant factor times the diameter; the interpolated branch applies
        ' the same factor to the interpolated diameter.
        Dim perimeter_ As Single = NumericConstants.GetDouble(10) * Diameter
        If isNonPrismatic Then
            Dim d3 As Single = percentage * (Diameter - MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z) + MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z
            Return NumericConstants.GetDouble(10) * d3
        End If
        Return perimeter_
    End Function
    Public Overrides Function cloneMe()
        ''' create a clone with these properties 
        Dim geoSection As New GeotextileStoneCol(Name)
        geoSection.SectionType = SectionType
        geoSection.Diameter = Diameter
        geoSection.SectionId = SectionId
        geoSection.ParametrizationConcreteSection()
        Return geoSection
    End Function
    Public Function getVolume(ByVal isplugged As Boolean, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

        ' Delegates to getA with the same interpolation arguments, so the result equals the
        ' cross-sectional area at that position.
        Return getA(1, percentage, previousSectionId, isNonPrismatic)
    End Function
    Public Overrides Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, Optional percentage As Single = 1, Optional previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)
        ' Binds the section renderer to the picture box and its background color before data is
        ' supplied; rendering must come after inputDrawdata.
        SectionGraphics.define(illustration, illustration.BackColor, NumericConstants.GetInt(1) <> 0, NumericConstants.GetInt(1))
        If isNonPrismatic Then
            SectionGraphics.inputDrawdata(getD(percentage, previousSectionId, isNonPrismatic))

        Else
            SectionGraphics.inputDrawdata(Diameter)

        End If
        SectionGraphics.rendering(graphics)


    End Sub
    Public Overrides Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, Lall As Single, DL As Single, Li As Single, scaleX As Single, scaleY As Single, pointofAxis As Single, Optional isNonPrismatic As Boolean = False, Optional previousSectionId As Integer = 0)
        SideGraphics.define(illustration, illustration.BackColor, NumericConstants.GetInt(0) <> 0, mybuffer)

        If isNonPrismatic Then
            ' The side drawing receives this diameter and the previous section's diameter, both
            ' converted by GeneralInfo.x; the previous one is also scaled by GeneralInfo.z, as in
            ' the interpolation formulas.
            SideGraphics.inputDrawdata(Lall, DL, Li, Diameter * MOD_3D_Project.GeneralInfo.x, pointofAxis, scaleX, scaleY, NumericConstants.GetInt(0) <> 0, MOD_3D_Project.Project3D.StoneColumnSections(previousSectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.z * MOD_3D_Project.GeneralInfo.x)
        Else
            SideGraphics.inputDrawdata(Lall, DL, Li, Diameter * MOD_3D_Project.GeneralInfo.x, pointofAxis, scaleX, scaleY, NumericConstants.GetInt(1) <> 0, NumericConstants.GetInt(1))
        End If
        SideGraphics.Draw()

    End Sub
    Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
        ' Writes one element carrying the ID attribute, with child elements for type, unit system,
        ' name, diameter, the cached Ieq and Aeq, and SectionId; numeric values rely on implicit
        ' conversion to text.
        x.WriteStartElement(StringResources.Decode("", 61108))
        x.WriteAttributeString(StringResources.Decode("", 62016), ID)
        x.WriteElementString(StringResources.Decode("", 58329), SectionType)
        x.WriteElementString(StringResources.Decode("", 60238), MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString(StringResources.Decode("", 61775), Name)
        x.WriteElementString(StringResources.Decode("", 60730), Diameter)
        x.WriteElementString(StringResources.Decode("", 63289), Ieq)
        x.WriteElementString(StringResources.Decode("", 57575), Aeq)
        x.WriteElementString(StringResources.Decode("", 60112), SectionId)

        x.WriteEndElement()


    End Sub
    Sub ReadFromXML(ByRef xL As XmlNode)
        ' Children whose names match none of the cases are skipped. Matching text is converted
        ' implicitly to Single or Integer, so text that is not numeric raises a conversion error.
        For Each xL1 As XmlNode In xL.ChildNodes
            Select Case xL1.LocalName
                Case StringResources.Decode("", 58058)
                    Name = xL1.InnerText
                Case StringResources.Decode("", 59638)
                    Diameter = xL1.InnerText
                Case StringResources.Decode("", 58766)
                    Ieq = xL1.InnerText
                Case StringResources.Decode("", 59495)
                    Aeq = xL1.InnerText

                Case StringResources.Decode("", 62749)
                    SectionId = xL1.InnerText
            End Select
        Next
        ' Rebuilds the concrete section after all fields are read, so it picks up the loaded
        ' Diameter, Ieq and Aeq.
        ParametrizationConcreteSection()
    End Sub
    ''' <summary>
    ''' Replaces SectionConcreteSection with a new object each time. Area and MomentOfInertiaX copy
    ''' the cached Aeq and Ieq, so they hold whatever the last getA, getAbearing, getI or XML read
    ''' left there.
    ''' </summary>
    Sub ParametrizationConcreteSection()
        ' convert a ParametrizationConcrete into a concrete section counterpart 
        SectionConcreteSection = New SectionModule.ConcreteSection(NumericConstants.GetInt(0))
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = NumericConstants.GetInt(21)
        SectionConcreteSection.TimberMatIndex = SectionId
        SectionConcreteSection.Height = Diameter
        SectionConcreteSection.Area = Aeq
        SectionConcreteSection.MomentOfInertiaX = Ieq
        ' A circular section has equal inertia about both axes, so InertiaY reuses the value just
        ' set.
        SectionConcreteSection.InertiaY = SectionConcreteSection.MomentOfInertiaX
    End Sub
    ''' <summary>
    ''' Reverse mapping used after unit conversion; only Name, Diameter and SectionId are taken
    ''' back, and the Ieq and Aeq caches are left unchanged.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef section As SectionModule.ConcreteSection)
        Name = section.Name
        Diameter = section.Height
        SectionId = section.TimberMatIndex

    End Sub
    Friend Sub WizardInput(valueA, valueB, valueC)
    End Sub


    Function getConcreteSection(Optional istappered = False, Optional rescale = 1)

        ' For a tapered request, Copy is called with a fresh temporary section and the rescaled
        ' result of that temporary is returned. Otherwise the stored field itself is returned.
        If istappered Then
            Dim temp As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(0)
            SectionConcreteSection.Copy(temp)
            Return temp.RescaleSection(rescale, False)
        End If

        Return SectionConcreteSection
    End Function
    Friend Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        ' in case of updating the units modify ONLY the parametrization as well 
        SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(SectionConcreteSection)
    End Sub
    Function quickSummary(Type As Integer)
        ' Selects a label by Type; only the matching branch appends Diameter followed by the
        ' GeneralInfo().d text. A Type matching no branch returns Nothing.
        If Type = 0 Then
            Return "Undefined"
        ElseIf Type = NumericConstants.GetInt(0) Then
            Return " Geotextile Stone Column"
        ElseIf Type = NumericConstants.GetInt(3) Then
            Return " Geotextile Stone Column"
        ElseIf Type = NumericConstants.GetInt(2) Then
            Return " Geotextile Stone Column D=" & Diameter & MOD_3D_Project.GeneralInfo().d

        End If


    End Function

    Public Overrides Function getSectionDescription(Optional istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)

        Dim SectionDescription = New String(NumericConstants.GetInt(2) - 1, NumericConstants.GetInt(3) - 1) {}
        SectionDescription(NumericConstants.GetInt(1), NumericConstants.GetInt(1)) = StringResources.Decode("", 61765)
        Return Nothing
    End Function


#Region "CADSolidModel Drawing"
    ''' <summary>
    ''' Assembles one section's mesh: solid and wire vertices, triangle and line indices, and
    ''' colors. Side strips are added only when connectWithPrevious is set, because those indices
    ''' reach back into the previous section's vertices.
    ''' </summary>
    Public Function DrawSection3D(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, Optional color = 0)
        ' Returns the mesh for this geometry 
        Dim _sectionMesh = New SectionGraphicsStorage()

        ' Both vertex sets use the same center and rotation angles, so the wire ring stays aligned
        ' with the solid ring.
        _sectionMesh.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        _sectionMesh.Wirevertices = SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, wireOffset)
        _sectionMesh.Sectionindices = SectionIndices(vertexId)
        _sectionMesh.Sectioncolors = SectionColors(color)

        _sectionMesh.Wireindices = WireIndices(vertexId)
        _sectionMesh.Wirecolors = WireColors()

        If connectWithPrevious Then
            _sectionMesh.SideIndices = SideIndices(vertexId)
            _sectionMesh.WireSideIndices = WireSideIndices(vertexId)
        End If

        _sectionMesh.renderingstyle = NumericConstants.GetInt(0)
        Return _sectionMesh
    End Function
    Public Overloads Function SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        ' calculates the vertices data
        Dim vertices As Single() = New Single(numVertex - 1) {}
        ' b is the diameter converted by GeneralInfo.x; the loop divides it by a constant to get
        ' the ring radius.
        Dim b As Double = Diameter * MOD_3D_Project.GeneralInfo.x
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(77)
            ' Ring points are stored interleaved as x, y and z. Each point lies at an angle
            ' proportional to i around the center, and every z is zc, so the ring is flat before
            ' rotation.
            vertices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0))) = xc + b / NumericConstants.GetDouble(11) * Math.Cos(i / NumericConstants.GetDouble(135) * NumericConstants.GetDouble(11) * NumericConstants.GetDouble(10))
            vertices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)) = yc + b / NumericConstants.GetDouble(11) * Math.Sin(i / NumericConstants.GetDouble(135) * NumericConstants.GetDouble(11) * NumericConstants.GetDouble(10))
            vertices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(3)) = zc
        Next
        ' The center point goes into fixed slots after the ring; SectionIndices uses it as the
        ' shared vertex of every triangle.
        vertices(NumericConstants.GetInt(843)) = xc
        vertices(NumericConstants.GetInt(374)) = yc
        vertices(NumericConstants.GetInt(461)) = zc

        ' Steps through the array point by point and rotates each stored coordinate triple about
        ' the center by the three angles.
        For i = NumericConstants.GetDouble(9) To vertices.Count() / NumericConstants.GetDouble(43) Step NumericConstants.GetDouble(9)

            rotatePoint(vertices(NumericConstants.GetDouble(43) * (i - NumericConstants.GetDouble(9))), vertices(NumericConstants.GetDouble(43) * (i - NumericConstants.GetDouble(9)) + NumericConstants.GetDouble(9)), vertices(NumericConstants.GetDouble(43) * (i - NumericConstants.GetDouble(9)) + NumericConstants.GetDouble(11)), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return vertices
    End Function
    Public Function SectionIndices(vertexId)
        ' calculates the triangleIndices
        Dim indices As Integer() = New Integer(NumericConstants.GetInt(843) - 1) {}
        ' Triangle fan: each triangle joins the center vertex to two neighboring ring vertices,
        ' and every index is offset by vertexId so several sections can share one vertex buffer.
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(43)
            indices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0))) = vertexId + NumericConstants.GetInt(77)
            indices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)) = vertexId + i - NumericConstants.GetInt(0)
            indices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(3)) = vertexId + i
        Next

        ' The final triangle, at fixed slots, joins the last ring vertex back to the first so that
        ' the disc is closed.
        indices(NumericConstants.GetInt(1089)) = vertexId + NumericConstants.GetInt(77)
        indices(NumericConstants.GetInt(1088)) = vertexId + NumericConstants.GetInt(43)
        indices(NumericConstants.GetInt(1087)) = vertexId + NumericConstants.GetInt(1)
        Return indices
    End Function
    Public Function SectionColors(colorv)

        Dim colors As Single() = New Single(numVertex - 1) {}
        ' One colorv value shades the ring from SandyBrown's components, and any other value uses
        ' a fixed scheme. Each component is reduced by a cosine of the ring position, so shading
        ' changes around the circumference.
        If colorv = NumericConstants.GetInt(1) Then
            For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(78)
                colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(2)) = System.Drawing.Color.SandyBrown.R / NumericConstants.GetDouble(669) - Math.Cos(i * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(450)) * NumericConstants.GetDouble(286)
                colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(3)) = System.Drawing.Color.SandyBrown.G / NumericConstants.GetDouble(669) - Math.Cos(i * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(450)) * NumericConstants.GetDouble(286)
                colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(0)) = System.Drawing.Color.SandyBrown.B / NumericConstants.GetDouble(669) - Math.Cos(i * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(450)) * NumericConstants.GetDouble(286)
            Next
        Else
            For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(78)
                colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(2)) = NumericConstants.GetDouble(2) - Math.Cos(i * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(450)) * NumericConstants.GetDouble(286)
                colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(3)) = NumericConstants.GetFloat(20)
                colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(0)) = NumericConstants.GetFloat(20)
            Next
        End If
        Return colors

    End Function
    Public Function SideIndices(vertexId)

        Dim sideIndexArray As Integer() = New Integer(NumericConstants.GetInt(169) - 1) {}
        ' ringOffset steps back from a vertex of this ring to the matching vertex of the previous
        ' section's ring, which must have been laid out just before it in the shared buffer.
        Dim ringOffset As Integer = NumericConstants.GetInt(78)
        ' Each ring segment gets two triangles that join two neighboring vertices of this ring
        ' with the matching pair of the previous ring, forming the wall between the two sections.
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(43)
            sideIndexArray(NumericConstants.GetInt(17) * (i - NumericConstants.GetInt(0))) = vertexId + (i - NumericConstants.GetInt(0))
            sideIndexArray(NumericConstants.GetInt(17) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)) = vertexId + i
            sideIndexArray(NumericConstants.GetInt(17) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(3)) = (vertexId + i - NumericConstants.GetInt(0) - ringOffset)
            sideIndexArray(NumericConstants.GetInt(17) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(2)) = (vertexId + i - NumericConstants.GetInt(0) - ringOffset)
            sideIndexArray(NumericConstants.GetInt(17) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(15)) = (vertexId + i - ringOffset)
            sideIndexArray(NumericConstants.GetInt(17) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(16)) = vertexId + i
        Next

        ' The fixed slots close the wall by joining the last segment back to the first on both
        ' rings.
        sideIndexArray(NumericConstants.GetInt(381)) = vertexId + NumericConstants.GetInt(1)
        sideIndexArray(NumericConstants.GetInt(442)) = vertexId + NumericConstants.GetInt(43)
        sideIndexArray(NumericConstants.GetInt(399)) = (vertexId + NumericConstants.GetInt(1) - ringOffset)
        sideIndexArray(NumericConstants.GetInt(441)) = (vertexId + NumericConstants.GetInt(1) - ringOffset)
        sideIndexArray(NumericConstants.GetInt(1360)) = (vertexId + NumericConstants.GetInt(43) - ringOffset)
        sideIndexArray(NumericConstants.GetInt(1361)) = (vertexId + NumericConstants.GetInt(43))
        Return sideIndexArray
    End Function
    Public Function SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, offset)
        ' calculates the vertices data
        Dim vertices As Single() = New Single(numVertex - 1) {}
        ' The offset widens the radius by offset divided by a constant, so the wire ring sits just
        ' outside the solid surface and stays visible over it.
        Dim b As Double = Diameter * MOD_3D_Project.GeneralInfo.x + offset / NumericConstants.GetInt(3)
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(77)
            vertices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0))) = xc + b / NumericConstants.GetDouble(11) * Math.Cos(i / NumericConstants.GetDouble(135) * NumericConstants.GetDouble(11) * NumericConstants.GetDouble(10))
            vertices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)) = yc + b / NumericConstants.GetDouble(11) * Math.Sin(i / NumericConstants.GetDouble(135) * NumericConstants.GetDouble(11) * NumericConstants.GetDouble(10))
            vertices(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(3)) = zc
        Next
        vertices(NumericConstants.GetInt(843)) = xc
        vertices(NumericConstants.GetInt(374)) = yc
        vertices(NumericConstants.GetInt(461)) = zc

        For i = NumericConstants.GetDouble(9) To vertices.Count() / NumericConstants.GetDouble(43) Step NumericConstants.GetDouble(9)

            rotatePoint(vertices(NumericConstants.GetDouble(43) * (i - NumericConstants.GetDouble(9))), vertices(NumericConstants.GetDouble(43) * (i - NumericConstants.GetDouble(9)) + NumericConstants.GetDouble(9)), vertices(NumericConstants.GetDouble(43) * (i - NumericConstants.GetDouble(9)) + NumericConstants.GetDouble(11)), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return vertices
    End Function
    Public Function WireIndices(vertexId)

        Dim indices As Integer() = New Integer(NumericConstants.GetInt(291) - 1) {}
        ' Line list: each pair of indices joins two neighboring ring vertices, offset by vertexId.
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(43)
            indices(NumericConstants.GetInt(3) * (i - NumericConstants.GetInt(0))) = vertexId + (i - NumericConstants.GetInt(0))
            indices(NumericConstants.GetInt(3) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)) = vertexId + i
        Next
        ' The closing segment from the last ring vertex to the first is written at fixed slots.
        indices(NumericConstants.GetInt(288)) = vertexId + NumericConstants.GetInt(1)
        indices(NumericConstants.GetInt(286)) = vertexId + NumericConstants.GetInt(43)

        Return indices
    End Function
    Public Function WireColors()

        Dim colors As Single() = New Single(NumericConstants.GetInt(33) - 1) {}
        ' Every component of every wire vertex gets the same constant, so the whole outline is
        ' drawn in one uniform color.
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(78)
            colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(2)) = NumericConstants.GetFloat(20)
            colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(3)) = NumericConstants.GetFloat(20)
            colors(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(0)) = NumericConstants.GetFloat(20)
        Next
        Return colors

    End Function
    Public Function WireSideIndices(vertexId)

        Dim sIndices As Integer() = New Integer(NumericConstants.GetInt(291) - 1) {}
        ' Builds the same consecutive-vertex line pairs as WireIndices, including the fixed
        ' closing segment.
        For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(43)
            sIndices(NumericConstants.GetInt(3) * (i - NumericConstants.GetInt(0))) = vertexId + (i - NumericConstants.GetInt(0))
            sIndices(NumericConstants.GetInt(3) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)) = vertexId + i
        Next

        sIndices(NumericConstants.GetInt(288)) = vertexId + NumericConstants.GetInt(1)

        sIndices(NumericConstants.GetInt(286)) = vertexId + NumericConstants.GetInt(43)


        Return sIndices
    End Function
    ''' <summary>
    ''' The coordinates are ByRef, so the rotated values are written back into the caller's array
    ''' elements. The point is moved to the origin, rotated about z, then x, then y, and moved back.
    ''' Rotations do not commute, so changing this order changes the result.
    ''' </summary>
    Sub rotatePoint(ByRef x, ByRef y, ByRef z, xc, yc, zc, thetax, thetay, thetaz)
        ' -> put the point in x, y ,z at origin of the coordinate system for rotation 
        x = x - xc
        y = y - yc
        z = z - zc
        ' rotation about z
        If thetaz <> NumericConstants.GetInt(1) Then
            Dim x2 As Single
            Dim y2 As Single
            ' The temporaries hold both new values until both are computed, because the second
            ' formula needs the original x and y.
            x2 = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            y2 = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = x2
            y = y2
        End If
        ' rotation about x
        If thetax <> NumericConstants.GetInt(1) Then
            Dim y2 As Single
            Dim z2 As Single
            y2 = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            z2 = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = z2
            y = y2
        End If
        ' rotation about y
        If thetay <> NumericConstants.GetInt(1) Then
            Dim z2 As Single
            Dim x2 As Single
            z2 = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            x2 = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = x2
            z = z2
        End If
        ' translate to desired point
        x = x + xc
        y = y + yc
        z = z + zc
    End Sub
    Public Sub adjustNumVertexes()

    End Sub

#End Region
End Class
