' Supplies a beam element's wireframe data, point rotation, a mass ratio and its inelastic section
' definition. The wire methods work on vertex indices counted from a base a, in groups of 12.
' WireIndicesbeam joins vertices inside one group, WireSideIndicesbeam links each vertex to its
' partner one group earlier, and WireColorsbeam gives one RGB triple per vertex of a group.
' GenerateSection reads unit factors, concrete data and steel data from CountryLookup, prints
' three materials and one section, and advances the caller's id counters so that successive
' elements get distinct ids.
Partial Friend Class BeamElement
    Inherits HelixPile.ParentSection
    'Graphics
    ''' <summary>
    ''' Returns 11 line segments as 22 vertex indices from a. Vertices a to a+9 form one chain, and
    ''' a+10 to a+11 form another that closes back to a.
    ''' </summary>
    Public Function WireIndicesbeam(ByVal a)
        Dim Temp(2 * 11 - 1) As Integer
        Temp(2 * 0 + 0) = a + 0
        Temp(2 * 0 + 1) = a + 1
        Temp(2 * 1 + 0) = a + 1
        Temp(2 * 1 + 1) = a + 2
        Temp(2 * 2 + 0) = a + 2
        Temp(2 * 2 + 1) = a + 3
        Temp(2 * 3 + 0) = a + 3
        Temp(2 * 3 + 1) = a + 4
        Temp(2 * 4 + 0) = a + 4
        Temp(2 * 4 + 1) = a + 5
        Temp(2 * 5 + 0) = a + 5
        Temp(2 * 5 + 1) = a + 6
        Temp(2 * 6 + 0) = a + 6
        Temp(2 * 6 + 1) = a + 7
        Temp(2 * 7 + 0) = a + 7
        Temp(2 * 7 + 1) = a + 8
        Temp(2 * 8 + 0) = a + 8
        Temp(2 * 8 + 1) = a + 9
        ' The pair list skips a + 9 to a + 10, which is why the vertices form two separate chains.
        Temp(2 * 9 + 0) = a + 10
        Temp(2 * 9 + 1) = a + 11
        Temp(2 * 10 + 0) = a + 11
        Temp(2 * 10 + 1) = a + 0
        Return Temp
    End Function
    Public Function WireColorsbeam()
        ' Twelve vertices times three components gives 36 entries: i = 1 fills 0 to 2 and i = 12
        ' fills 33 to 35, with every component set to 20.
        Dim Temp(3 * 12 - 1) As Single
        For i = 1 To 12 Step 1
            Temp(3 * i - 3) = 20
            Temp(3 * i - 2) = 20
            Temp(3 * i - 1) = 20
        Next
        Return Temp
    End Function
    Public Function WireSideIndicesbeam(ByVal a)
        ' nDiff is the group size, so each index a + k is paired with the same position one group
        ' earlier; a = 24 gives the pairs (24, 12) through (35, 23). An a below 12 yields negative
        ' indices.
        Dim nDiff = 12
        Dim Temp(2 * 12 - 1) As Integer
        Temp(2 * 0 + 0) = a
        Temp(2 * 0 + 1) = a - nDiff
        Temp(2 * 1 + 0) = a + 1
        Temp(2 * 1 + 1) = a + 1 - nDiff
        Temp(2 * 2 + 0) = a + 2
        Temp(2 * 2 + 1) = a + 2 - nDiff
        Temp(2 * 3 + 0) = a + 3
        Temp(2 * 3 + 1) = a + 3 - nDiff
        Temp(2 * 4 + 0) = a + 4
        Temp(2 * 4 + 1) = a + 4 - nDiff
        Temp(2 * 5 + 0) = a + 5
        Temp(2 * 5 + 1) = a + 5 - nDiff
        Temp(2 * 6 + 0) = a + 6
        Temp(2 * 6 + 1) = a + 6 - nDiff
        Temp(2 * 7 + 0) = a + 7
        Temp(2 * 7 + 1) = a + 7 - nDiff
        Temp(2 * 8 + 0) = a + 8
        Temp(2 * 8 + 1) = a + 8 - nDiff
        Temp(2 * 9 + 0) = a + 9
        Temp(2 * 9 + 1) = a + 9 - nDiff
        Temp(2 * 10 + 0) = a + 10
        Temp(2 * 10 + 1) = a + 10 - nDiff
        Temp(2 * 11 + 0) = a + 11
        Temp(2 * 11 + 1) = a + 11 - nDiff
        Return Temp
    End Function
    ''' <summary>
    ''' Angles are radians because they go straight to Math.Cos and Math.Sin. The parameters have no
    ''' type, so they are Object and arithmetic on them is late-bound. Results come back through the
    ''' ByRef x, y and z.
    ''' </summary>
    Public Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal xc, ByVal yc, ByVal zc, ByVal rotx, ByVal roty, ByVal rotz)

        Dim xNew As Single
        Dim yNew As Single
        Dim zNew As Single

        'Move the point back to the origin
        x -= xc
        ' Together with the x shift, this makes the rotations turn the point about (xc, yc, zc)
        ' rather than about the origin; the shift is undone at the end.
        y -= yc
        z -= zc

        'Rotate About the Z-Axis
        If rotz <> 0 Then
            ' Rotations apply about Z, then X, then Y. They do not commute, so reordering them
            ' changes the result, and an axis with a zero angle is skipped. Temporaries let both
            ' new coordinates be computed from the old pair before either is overwritten.
            xNew = x * Math.Cos(rotz) - y * Math.Sin(rotz)
            yNew = x * Math.Sin(rotz) + y * Math.Cos(rotz)
            x = xNew
            y = yNew
        End If
        'Rotate About the X-Axis
        If rotx <> 0 Then
            yNew = y * Math.Cos(rotx) - z * Math.Sin(rotx)
            zNew = y * Math.Sin(rotx) + z * Math.Cos(rotx)
            z = zNew
            y = yNew
        End If

        If roty <> 0 Then
            ' With roty = π/2, the point (1, 0, 0) moves to (0, 0, -1).
            zNew = z * Math.Cos(roty) - x * Math.Sin(roty)
            xNew = z * Math.Sin(roty) + x * Math.Cos(roty)

            x = xNew
            z = zNew
        End If


        'Move the Point Back
        x += xc
        y += yc
        z += zc

    End Sub
    Public Function getMass()
        'add concrete mass
        Dim mass As Double = Math.PI * Depth ^ 2 / 4 * CountryLookup.Concrete(ConcreteId).g
        'add steel mass
        mass += CountryLookup.Steel(0).g * Beam.A
        ' Concrete g times the circular area π·Depth²/4, plus the steel term, is divided by the
        ' product of the first design section's water height and ProjectInfo.v. For Depth = 2 the
        ' area is π.
        Return mass / (CountryLookup.DesignSections(0).Water().Height * CountryLookup.DesignSections(0).ProjectInfo.v)
    End Function
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)
        'Steel Materials
        Dim lunites As Double
        ' lunitL scales lengths. lunites scales stresses and moduli: it is 1 / x² when UnitSystem
        ' is 1 and GeneralInfo.s otherwise. lunitF is the same factor, applied to strengths.
        Dim lunitL = CountryLookup.GeneralInfo.x
        If CountryLookup.GeneralInfo.UnitSystem = 1 Then
            lunites = 1 / CountryLookup.GeneralInfo.x ^ 2
        Else
            lunites = CountryLookup.GeneralInfo.s
        End If
        Dim lunitF = lunites
        Dim s As Object = getSteelSection(0, 0, False)
        Dim secSteel As SteelBeamXml.SteelBeamSection
        ' A null result from getSteelSection falls back to a default SteelBeamSection, so later
        ' reads see its default field values.
        secSteel = If(s Is Nothing, New SteelBeamXml.SteelBeamSection, CType(s, SteelBeamXml.SteelBeamSection))
        Dim D As Single = Depth
        Dim concreteIndex As Integer = ConcreteId
        ' Create Steel Material01 
        Dim Steel As New steel01
        Steel.id = materialId
        Steel.inputsteel(secSteel.Fy * lunitF, secSteel.E * lunites)
        Steel.printmaterial(Steel.id)
        ' create unconfined concrete
        Dim ConcreteU As New concPopovic
        ConcreteU.id = materialId + 1
        ConcreteU.inputconcrete(CountryLookup.Concrete(concreteIndex).Fc * lunitF, 0.003, CountryLookup.Concrete(concreteIndex).E * lunites)
        ConcreteU.printmaterial(ConcreteU.id)
        Dim SectionList As New List(Of InelasticSection)
        ' Type picks the shape. Type 1 gives a pipe with circular confined concrete, type 2 a
        ' hollow square with rectangular confined concrete, and type 0 an I-beam whose core uses
        ' the unconfined model. Only these three values add to SectionList, and the Count - 1
        ' lookups below rely on that entry.
        If secSteel.Type = 1 Then
            Dim ConcreteC As New concLiangCir
            ConcreteC.id = materialId + 2
            ConcreteC.inputconfinedConcrete(CountryLookup.Concrete(concreteIndex).Fc * lunitF, 0.003, CountryLookup.Concrete(concreteIndex).E * lunites, secSteel.Fy * lunitF, secSteel.Type, secSteel.D * lunitL, secSteel.tP * lunitL)
            SectionList.Add(New SteelPipe())
            ' The pipe takes inner diameter D - 2 * tP, so D = 0.5 and tP = 0.02 give 0.46 before
            ' unit scaling.
            SectionList(SectionList.Count - 1).inputSteelPipe(Steel.id, ConcreteC.id, ConcreteU.id, (secSteel.D - 2 * secSteel.tP) * lunitL, secSteel.D * lunitL, secSteel.E * lunites, D * lunitL, CountryLookup.Concrete(concreteIndex).E * lunites, 0, 0)
        ElseIf secSteel.Type = 2 Then
            Dim ConcreteC As New ConcLiangRec
            ConcreteC.id = materialId + 2
            ConcreteC.inputconfinedConcrete(CountryLookup.Concrete(concreteIndex).Fc * lunitF, 0.003, CountryLookup.Concrete(concreteIndex).E * lunites, secSteel.Fy * lunitF, secSteel.Type, secSteel.D * lunitL, secSteel.tP * lunitL)
            SectionList.Add(New SteelHollowSquare())
            SectionList(SectionList.Count - 1).inputSteelHollowSquare(Steel.id, ConcreteC.id, ConcreteU.id, secSteel.D * lunitL, secSteel.tP * lunitL, secSteel.E * lunites, D * lunitL, CountryLookup.Concrete(concreteIndex).E * lunites, 0, 0)
        ElseIf secSteel.Type = 0 Then
            Dim ConcreteC As New concPopovic
            ConcreteC.id = materialId + 2
            ConcreteC.inputconcrete(CountryLookup.Concrete(concreteIndex).Fc * lunitF, 0.003, CountryLookup.Concrete(concreteIndex).E * lunites)
            SectionList.Add(New steelIbeam())
            SectionList(SectionList.Count - 1).inputSteelIbeam(Steel.id, ConcreteC.id, ConcreteU.id, secSteel.bf * lunitL, secSteel.tf * lunitL, secSteel.D * lunitL, secSteel.tw * lunitL, secSteel.E * lunites, secSteel.J, secSteel.Iyy, D * lunitL, CountryLookup.Concrete(concreteIndex).E * lunites)
        End If
        Dim EIz As Double
        ' EIz adds the scaled steel term on J to the concrete term on the full circle's πD⁴/64,
        ' which is about 0.0491 for D = 1.
        EIz = secSteel.E * lunites / 200000 * secSteel.J
        EIz += CountryLookup.Concrete(concreteIndex).E * lunites / 25000 * (Math.PI * D ^ 4 / 64)
        SectionList(SectionList.Count - 1).PrintSection(sectionId, EIz)
        ' The element keeps its section id before the ByRef counters advance, so the next call
        ' receives fresh ids.
        OpenseesSectionid = sectionId
        sectionId += 1
        materialId += 3
    End Sub
End Class
