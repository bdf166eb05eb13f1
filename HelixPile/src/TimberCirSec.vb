' Models a solid circular timber section of diameter D. It supplies area, inertia, perimeter, mass
' and elastic properties to the analysis, and has a tapered variant that interpolates the diameter
' linearly from the previous non-helical section's diameter to D. A mirror ConcreteSection is
' rebuilt from D, TimberId and the cached Aeq/Ieq on construction, cloning and XML read. Unit
' conversion runs through that mirror and copies the result back. The class also builds 2D
' drawings through its graphics helpers and 3D mesh data: a 33-vertex ring (32 rim points plus the
' centre) with fan, side-strip and wire indices, all rotated about the centre.
Imports OpenTK

Friend Class TimberCirSec
    Inherits ParentSection
    Public SectionType As Integer = 4
    Public D As Single
    ''' <summary>
    ''' Ieq and Aeq hold the last full-diameter results of getI and getA/getAbearing; they are
    ''' written to XML and copied into the mirror section.
    ''' </summary>
    Private Ieq As Single
    Private Aeq As Single
    Public TimberId As Integer
    Friend SectionConcreteSection As ConcreteSection 'used for collapsing and stuff
    Friend DetailedSection As SectionAnalysis.SectionState
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    Public SectionGraphics As New GraphicsTimberCirc
    Public SideGraphics As New GraphicsTimberCircSide
    ''' <summary>
    ''' Buffer sizes for the 3D ring: 99 = 33 vertices × 3 coordinates, 96 = 32 triangles × 3, 192 =
    ''' 32 side quads × 2 triangles × 3, 64 = 32 line segments × 2 ends.
    ''' </summary>
    Public numVertex As Integer = 99
    Public numIndices As Integer = 96
    Public numSideNdices As Integer = 192
    Public numWireIndices As Integer = 64
    Public numWireSideIndices As Integer = 64

    Public Sub New(ByVal name)
        Me.Name = name
        Me.TimberId = 0
        D = 12
        Me.ParametrizationConcreteSection()
    End Sub


    Public Overrides Function CheckMaterialIndexes()
        ' Pulls TimberId down to the last index of ModMain.Timber so a shortened material list
        ' cannot leave it past the end.
        TimberId = Math.Min(TimberId, ModMain.Timber.GetUpperBound(0))
    End Function

    Public Overrides Function getE()
        Return ModMain.Timber(TimberId).E
    End Function

    Public Overrides Function getI(Optional ByVal percentage As Single = 1,
                                   Optional ByVal previousSectionId As Integer = 0,
                                   Optional ByVal isNonPrismatic As Boolean = False) 'overrides the plate sectin function
        ' Solid-circle inertia πD⁴/64, e.g. D = 12 gives π·20736/64 ≈ 1017.9; the cache always
        ' uses the full D, even when a tapered value is returned.
        Ieq = Math.PI * D ^ 4 / 64
        If Not isNonPrismatic Then
            Return Ieq
        Else
            ' Linear taper DD = prev + percentage·(D − prev); e.g. previous diameter 10, D = 12,
            ' percentage 0.5 gives DD = 11, while percentage 1 gives D itself.
            Dim DD As Single = CType(percentage * (D - CountryLookup.NonHelicalSections(previousSectionId).getD) + CountryLookup.NonHelicalSections(previousSectionId).getD, Single)
            Return Math.PI * DD ^ 4 / 64
        End If


    End Function

    Public Overrides Function getA(Optional ByVal Isplugged As Boolean = False,
                                   Optional ByVal percentage As Single = 1,
                                   Optional ByVal previousSectionId As Integer = 0,
                                   Optional ByVal isNonPrismatic As Boolean = False)
        ' Solid-circle area πD²/4, e.g. D = 12 gives ≈ 113.1; the plugging flag is ignored because
        ' a solid section has no core.
        Aeq = Math.PI * D ^ 2 / 4
        If Not isNonPrismatic Then
            Return Aeq
        Else
            Dim DD As Single = CType(percentage * (D - CountryLookup.NonHelicalSections(previousSectionId).getD) + CountryLookup.NonHelicalSections(previousSectionId).getD, Single)
            Return Math.PI * DD ^ 2 / 4

        End If
    End Function

    Public Overrides Function getAbearing(Optional ByVal Isplugged As Boolean = False,
                                   Optional ByVal percentage As Single = 1,
                                   Optional ByVal previousSectionId As Integer = 0,
                                   Optional ByVal isNonPrismatic As Boolean = False)
        ' Bearing area equals the full cross-section area, with the same taper interpolation as
        ' getA.
        Aeq = Math.PI * D ^ 2 / 4
        If Not isNonPrismatic Then
            Return Aeq
        Else
            Dim DD As Single = CType(percentage * (D - CountryLookup.NonHelicalSections(previousSectionId).getD) + CountryLookup.NonHelicalSections(previousSectionId).getD, Single)
            Return Math.PI * DD ^ 2 / 4

        End If
    End Function

    Public Overrides Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)
        ' This section contributes no soil bearing area, whatever the plugging flag.
        Return 0
    End Function


    Public Overrides Function getOmega(Optional ByRef tampered As Object = False, Optional ByRef previousSectionid As Object = 0, Optional ByRef Li As Object = 0)
        If tampered Then
            ' Taper angle in degrees: atan of half the diameter change over the converted length
            ' ConvLD·Li; e.g. previous 14, D 12, ConvLD·Li 100 gives atan(0.01) ≈ 0.573°, positive
            ' when the previous section is wider.
            Return 180 / Math.PI * Math.Atan((CountryLookup.NonHelicalSections(previousSectionid).getD - Me.D) / 2 / (MOD_3D_Project.GeneralInfo.ConvLD * Li))
        Else
            Return 0
        End If
    End Function
    Public Overrides Function getElasticSection(ByVal id,
                                                ByVal scaleA, ByVal scaleX,
                                                   ByVal scaleE, ByVal scaleI, Optional ByVal istapered = False, Optional ByRef previoussectionid = 0, Optional ByRef percentage = 1) As Object
        ' Both inertia arguments use the same getI and both depth arguments use getD/getDside
        ' because a circle is symmetric; the mass is scaled by scaleA like the area.
        Dim elasticSection As New ElasticSection 'declare once in the begining
        ' every shape defines new elastic section and returns it
        If istapered Then
            elasticSection.inputElastic(id, scaleA * getA(False, percentage, previoussectionid, istapered), scaleE * getE, scaleI * getI(percentage, previoussectionid, istapered), scaleI * getI(percentage, previoussectionid, istapered), scaleA * getMass, scaleX * getD(percentage, previoussectionid, istapered), scaleX * getDside(percentage, previoussectionid, istapered))
        Else
            elasticSection.inputElastic(id, scaleA * getA(), scaleE * getE, scaleI * getI(), scaleI * getI(), scaleA * getMass, scaleX * getD, scaleX * getDside)
        End If
        Return elasticSection
    End Function

    Public Function getMass()
        ' Mass term is area × the timber's g divided by the product of
        ' DesignSections(0).Water.Height and ConvG; it always uses the full D and ignores any
        ' taper.
        Return (Math.PI * D ^ 2 / 4) * ModMain.Timber(TimberId).g / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG)
    End Function

    Public Overrides Function getExternalMaterial()
        Return 2 'soil
    End Function

    'helix shapes change grapchis only when percentage<>1
    Public Overrides Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        If isNonPrismatic Then
            ' Same interpolation as getI/getA, so drawings and elastic depths follow the tapered
            ' diameter.
            Return CType(percentage * (D - CountryLookup.NonHelicalSections(previousSectionId).getD) + CountryLookup.NonHelicalSections(previousSectionId).getD, Single)
        Else
            Return D
        End If
    End Function

    Public Overrides Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal ISNONPRISMATIC As Boolean = False)
        ' For a circle the side depth equals the front depth, including the tapered case.
        If ISNONPRISMATIC Then Return CType(percentage * (D - CountryLookup.NonHelicalSections(previousSectionId).getD) + CountryLookup.NonHelicalSections(previousSectionId).getD, Single)
        Return D
    End Function
    Public Function getDsideWiz(ByRef nonhelicalsections As List(Of Object), Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal ISNONPRISMATIC As Boolean = False)
        ' Same as getDside, but the previous diameter comes from the list passed in rather than
        ' from CountryLookup.NonHelicalSections.
        If ISNONPRISMATIC Then Return CType(percentage * (D - nonhelicalsections(previousSectionId).getD) + nonhelicalsections(previousSectionId).getD, Single)
        Return D
    End Function


    Public Overrides Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        ' Perimeter πD; the tapered branch returns π times the interpolated diameter instead.
        Dim p As Single = Math.PI * D
        If isNonPrismatic Then
            Dim DD As Single = CType(percentage * (D - CountryLookup.NonHelicalSections(previousSectionId).getD) + CountryLookup.NonHelicalSections(previousSectionId).getD, Single)

            Return Math.PI * DD
        End If
        Return p
    End Function
    'helix shapes change grapchis only when percentage<>1

    Public Overrides Function cloneMe()
        ' Cloning goes through the constructor and then rebuilds the mirror, so the clone gets its
        ' own ConcreteSection rather than sharing this one's.
        Dim cloned As New TimberCirSec(Name)
        cloned.SectionType = SectionType
        cloned.D = D
        cloned.TimberId = TimberId
        cloned.ParametrizationConcreteSection()
        Return cloned
    End Function
    Public Function getVolume(ByVal isplugged As Boolean, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        ' Volume per unit length equals the area; the plugging flag has no effect.
        Return getA(, percentage, previousSectionId, isNonPrismatic)
    End Function


    Public Overrides Sub DrawSection(ByRef illustration As System.Windows.Forms.PictureBox, ByRef graphics As System.Drawing.Graphics,
                                     Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        SectionGraphics.define(illustration, illustration.BackColor)
        If isNonPrismatic Then
            ' A tapered section is drawn at its interpolated diameter for this percentage.
            SectionGraphics.inputDrawdata(getD(percentage, previousSectionId, isNonPrismatic))
        Else
            SectionGraphics.inputDrawdata(D) 'the cad drawing in needs to know if it is tampered or not
        End If

        SectionGraphics.rendering(graphics)
    End Sub

    Public Overrides Sub DrawSide(ByRef illustration As System.Windows.Forms.PictureBox, ByRef graphics As Drawing.Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single,
                                  Optional ByVal isNonPrismatic As Boolean = False, Optional ByVal previousSectionId As Integer = 0)
        SideGraphics.define(illustration, illustration.BackColor, True, mybuffer)
        If isNonPrismatic Then
            ' The tapered side view receives both this diameter and the previous section's
            ' diameter, each scaled to drawing units by ConvDX, with the True flag selecting the
            ' taper drawing.
            SideGraphics.inputDrawdata(Lall, DL, Li, D * MOD_3D_Project.GeneralInfo.ConvDX, pointofAxis, scaleX, scaleY, True, CountryLookup.NonHelicalSections(previousSectionId).getD * MOD_3D_Project.GeneralInfo.ConvDX)
        Else
            SideGraphics.inputDrawdata(Lall, DL, Li, D * MOD_3D_Project.GeneralInfo.ConvDX, pointofAxis, scaleX, scaleY, False)
        End If

        SideGraphics.draw()
    End Sub

#Region "XML read /write bject members which contribute to the material eg youngs modulus"
    Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
        ' SectionType and UnitSystem are written out, but ReadFromXML does not read them back.
        x.WriteStartElement("NonHelicalSection")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("SectionType", SectionType)
        x.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Name) 'string
        x.WriteElementString("D", D)
        x.WriteElementString("Ieq", Ieq)
        x.WriteElementString("Aeq", Aeq)
        x.WriteElementString("TimberId", TimberId)
        x.WriteEndElement()
    End Sub

    Public Sub ReadFromXML(ByRef xL As System.Xml.XmlNode)
        ' Child elements with other names are skipped; text is converted implicitly to Single or
        ' Integer, which throws on unparsable text.
        For Each xG As System.Xml.XmlNode In xL.ChildNodes
            Select Case xG.LocalName
                Case "Name"
                    Name = xG.InnerText
                Case "D"
                    D = xG.InnerText
                Case "Ieq"
                    Ieq = xG.InnerText
                Case "Aeq"
                    Aeq = xG.InnerText
                Case "TimberId"
                    TimberId = xG.InnerText
            End Select
        Next
        Me.ParametrizationConcreteSection() 'geta consistent section so no backcalculatio is requaired in next reading if the units are imperial(data are written in metric)
    End Sub
#End Region

    Sub ParametrizationConcreteSection()
        'This sectiontype now uses multilayer Rectangular sections.

        Me.SectionConcreteSection = New ConcreteSection(1)
        Me.SectionConcreteSection.Name = Me.Name
        ' Type 10 with TimberMatIndex marks the mirror as timber; Ieq is used for both axes
        ' because the circle is symmetric.
        Me.SectionConcreteSection.Type = 10
        Me.SectionConcreteSection.TimberMatIndex = Me.TimberId

        Me.SectionConcreteSection.Height = Me.D
        Me.SectionConcreteSection.Area = Me.Aeq
        Me.SectionConcreteSection.MomentOfInertiaX = Me.Ieq 'this is reversed (yes it is)
        Me.SectionConcreteSection.InertiaY = Me.SectionConcreteSection.MomentOfInertiaX
    End Sub
    ''' <summary>
    ''' Reverse mapping used after unit conversion: only Name, D and TimberId return, and Ieq/Aeq
    ''' are refreshed on the next getI/getA call.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef concretesection As ConcreteSection)
        'This sectiontype now uses multilayer Rectangular sections.
        Name = concretesection.Name
        D = concretesection.Height
        TimberId = concretesection.TimberMatIndex
    End Sub

    Friend Sub WizardInput(ByVal D, ByVal istampered, ByVal L)

    End Sub

    Function getConcreteSection(Optional ByVal istappered = False, Optional ByVal rescale = 1)
        ' A tapered request gets a rescaled copy so the shared mirror stays unchanged; otherwise
        ' the mirror itself is returned, and changes made by the caller affect this section.
        If istappered Then
            Dim scaledSection As New ConcreteSection(1)
            Me.SectionConcreteSection.Copy(scaledSection)
            scaledSection = scaledSection.RescaleSection(rescale, False)
            Return scaledSection
        Else
            Return Me.SectionConcreteSection
        End If
    End Function
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        ' Order matters: the mirror is converted first, then D and TimberId are pulled back from
        ' it in the new units.
        Me.SectionConcreteSection.ModifyUnits(U, DoRound)
        Me.ParametrizationFromConcreteSection(Me.SectionConcreteSection) 'Export to Till Memory
    End Sub

    Public Function quickSummary(ByVal Type As Integer)
        Dim out As String
        ' Types 0–3 give label text; any other value returns Nothing.
        If Type = 0 Then
            out = " Section "
        ElseIf Type = 1 Then
            out = " Circular Timber"
        ElseIf Type = 2 Then
            out = "Section Dimensions"
        ElseIf Type = 3 Then
            out = "D=" & D & MOD_3D_Project.GeneralInfo.UnitD
        End If
        Return out
    End Function
    Public Overrides Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)
        Dim sectString(3 - 1, 1) As String

        sectString(0, 0) = " Section Shape"

        Return Nothing
    End Function

    Function DrawSection3D(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, Optional ByVal color = 0)
        Dim x As New SectionGraphicsStorage
        x.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        x.Wirevertices = SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, wireOffset)
        ' Fan, colour and wire data refer only to this ring's vertices starting at vertexId.
        x.Sectionindices = SectionIndices(vertexId)
        x.Sectioncolors = SectionColors(color)
        x.Wireindices = WireIndices(vertexId)
        x.Wirecolors = WireColors()
        ' Side triangles reach back to the preceding ring's vertices (vertexId − 33), so they are
        ' built only when a previous ring exists.
        If connectWithPrevious Then
            x.SideIndices = SideIndices(vertexId)
            x.WireSideIndices = WireSideIndices(vertexId)
        End If
        x.renderingstyle = 1
        Return x
    End Function
    Function SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        'construct the vertices
        Dim vertices(numVertex - 1) As Single
        Dim aDiameter As Double = D * MOD_3D_Project.GeneralInfo.ConvDX
        ' Rim point i sits at angle i/32·2π, so point 32 lands at 2π, the same spot as angle 0;
        ' the ring still closes with 32 distinct points.
        For i As Integer = 1 To 32
            vertices(3 * (i - 1)) = xc + (aDiameter / 2 * Math.Cos(i / 32 * 2 * Math.PI))
            vertices(3 * (i - 1) + 1) = yc + (aDiameter / 2 * Math.Sin(i / 32 * 2 * Math.PI))
            vertices(3 * (i - 1) + 2) = zc

        Next

        ' Slot 32 (floats 96–98) holds the centre, which is the hub of the triangle fan.
        vertices(96) = xc
        vertices(97) = yc
        vertices(98) = zc
        ' vertices.Count / 3 = 33, so the centre is passed through rotatePoint too, and rotating
        ' about itself leaves it in place.
        For i = 1 To vertices.Count / 3
            rotatePoint(vertices(3 * (i - 1)), vertices(3 * (i - 1) + 1), vertices(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next i
        Return vertices
    End Function
    Function SectionIndices(vertexId)

        Dim indices(95) As Integer
        ' Fan triangles (centre, rim i−1, rim i) for i = 1..31 give 31 triangles; the final
        ' triangle after the loop closes rim 31 back to rim 0.
        For i = 1 To 31
            indices(3 * (i - 1)) = vertexId + 32
            indices(3 * (i - 1) + 1) = vertexId + (i) - 1
            indices(3 * (i - 1) + 2) = vertexId + (i)

        Next
        indices(93) = vertexId + 32
        indices(94) = vertexId + 31
        indices(95) = vertexId + 0

        Return indices
    End Function

    Function SectionColors(ByVal colorv As Object)
        Dim colors(98) As Single

        ' 99 floats = 33 RGB triples; each channel is offset by −0.15·cos(2πi/33), e.g. i = 33
        ' subtracts 0.15 and i ≈ 16 adds about 0.15, giving shading around the ring.
        If colorv = 0 Then
            'Section
            For i = 1 To 33


                colors(3 * i - 3) = Color.SandyBrown.R / 255 - Math.Cos(i * 2 * Math.PI / 33) * 0.15
                colors(3 * i - 2) = Color.SandyBrown.G / 255 - Math.Cos(i * 2 * Math.PI / 33) * 0.15
                colors(3 * i - 1) = Color.SandyBrown.B / 255 - Math.Cos(i * 2 * Math.PI / 33) * 0.15
            Next
        Else
            'timber is selected
            For i = 1 To 33

                ' The selected state uses a shaded red ramp with green and blue at zero.
                colors(3 * i - 3) = 0.7 - Math.Cos(i * 2 * Math.PI / 33) * 0.15
                colors(3 * i - 2) = 0
                colors(3 * i - 1) = 0
            Next
        End If


        Return colors
    End Function
    Function SideIndices(ByVal vertexId)
        Dim indices(191) As Integer
        ' 33 is one full ring (32 rim points + centre), so subtracting it reaches the same rim
        ' point on the previous ring stored just before this one.
        Dim numIndices0 As Integer = 33

        For i = 1 To 31
            ' Each rim edge i−1→i and its twin on the previous ring form a quad split into two
            ' triangles, 6 indices per edge; the last six close edge 31→0.
            indices(6 * (i - 1)) = vertexId + (i - 1)
            indices(6 * (i - 1) + 1) = vertexId + i
            indices(6 * (i - 1) + 2) = vertexId + i - 1 - numIndices0
            indices(6 * (i - 1) + 3) = vertexId + i - 1 - numIndices0
            indices(6 * (i - 1) + 4) = vertexId + i - numIndices0
            indices(6 * (i - 1) + 5) = vertexId + i

        Next

        indices(186) = vertexId + 0
        indices(187) = vertexId + 31
        indices(188) = vertexId + 0 - numIndices0
        indices(189) = vertexId + 0 - numIndices0
        indices(190) = vertexId + 31 - numIndices0
        indices(191) = vertexId + 31
        Return indices
    End Function

    Function SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, offset)
        'defines the wires and not the section
        'construct the vertices
        Dim vertices(numVertex - 1) As Single
        ' Adding offset/2 to the diameter pushes the wire ring offset/4 outward in radius so the
        ' lines do not overlap the filled face.
        Dim aDiameter As Double = D * MOD_3D_Project.GeneralInfo.ConvDX + offset / 2 'so that it is separate from the section
        For i As Integer = 1 To 32
            vertices(3 * (i - 1)) = xc + (aDiameter / 2 * Math.Cos(i / 32 * 2 * Math.PI))
            vertices(3 * (i - 1) + 1) = yc + (aDiameter / 2 * Math.Sin(i / 32 * 2 * Math.PI))
            vertices(3 * (i - 1) + 2) = zc

        Next

        vertices(96) = xc
        vertices(97) = yc
        vertices(98) = zc
        For i = 1 To vertices.Count / 3
            rotatePoint(vertices(3 * (i - 1)), vertices(3 * (i - 1) + 1), vertices(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next i
        Return vertices
    End Function
    Function WireIndices(vertexId)
        'defines the wires and not the section
        Dim indices(63) As Integer
        ' Line segments join consecutive rim points and the last pair closes 0–31; the centre
        ' vertex is not used by the wire.
        For i = 1 To 31
            indices(2 * (i - 1)) = vertexId + (i - 1)
            indices(2 * (i - 1) + 1) = vertexId + (i)

        Next


        indices(62) = vertexId + 0
        indices(63) = vertexId + 31


        Return indices
    End Function

    Function WireColors()
        Dim color(98) As Single

        ' All 33 wire vertices are black.
        For i = 1 To 33
            color(3 * i - 3) = 0
            color(3 * i - 2) = 0
            color(3 * i - 1) = 0
        Next


        Return color
    End Function
    Function WireSideIndices(ByVal vertexId)
        'defines the wires and not the section
        Dim indices(63) As Integer

        ' Produces the same rim outline as WireIndices; no lines link back to the previous ring.
        For i = 1 To 31
            indices(2 * (i - 1)) = vertexId + (i - 1)
            indices(2 * (i - 1) + 1) = vertexId + (i)

        Next

        indices(62) = vertexId + 0
        indices(63) = vertexId + 31
        Return indices
    End Function
    Sub rotatePoint(ByRef x, ByRef y, ByRef z, xc, yc, zc, thetax, thetay, thetaz)
        'first translates the system, then rotates around the z, then rotates around the x' and finally it translates back
        x -= xc
        y -= yc
        z -= zc
        If thetaz <> 0 Then
            Dim x2, y2 As Single
            x2 = CType(x * Math.Cos(thetaz) - y * Math.Sin(thetaz), Single)
            y2 = CType(x * Math.Sin(thetaz) + y * Math.Cos(thetaz), Single)

            x = x2
            y = y2
        End If
        If thetax <> 0 Then

            Dim y2, z2 As Single
            y2 = CType(y * Math.Cos(thetax) - z * Math.Sin(thetax), Single)
            z2 = CType(y * Math.Sin(thetax) + z * Math.Cos(thetax), Single)

            z = z2
            y = y2
        End If


        If thetay <> 0 Then

            Dim x2, z2 As Single
            ' Rotation about y: z' = z·cos − x·sin and x' = z·sin + x·cos, with both computed from
            ' the unrotated values before assignment.
            z2 = CType(z * Math.Cos(thetay) - x * Math.Sin(thetay), Single)
            x2 = CType(z * Math.Sin(thetay) + x * Math.Cos(thetay), Single)


            x = x2
            z = z2
        End If

        x += xc
        y += yc
        z += zc
    End Sub
    Public Sub adjustNumVertexes()
    End Sub

End Class
