Partial Friend Class BeamElement
    Inherits ParentSection
    Public Depth As Single
    Public ConcreteId As Integer
    Public HasConcreteSection As Boolean
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend FirstAnchor, ConcreteMaterial As SectionAnalysis.SectionState
    Friend Beam As SteelBeamXml.SteelBeamSection = Nothing
    Public SteelGraphics As New GraphicsSteel
    Public SteelSideGraphics As New GraphicsSteelSide
    ''' <summary>
    ''' Counts read from BinaryResources each time an instance is created; they are plain public
    ''' fields, so each element carries its own copy of them.
    ''' </summary>
    Public numVertex As Integer = BinaryResources.GetInt(81)
    Public numIndices As Integer = BinaryResources.GetInt(27)
    Public numSideNdices As Integer = BinaryResources.GetInt(77)
    Public numWireIndices As Integer = BinaryResources.GetInt(27)
    Public numWireSideIndices As Integer = BinaryResources.GetInt(27)

    ''' <summary>
    ''' Sets the section type code and a default Depth, and starts ConcreteId at the first concrete
    ''' entry, so these defaults are in place before ParametrizationConcreteSection runs.
    ''' </summary>
    Public Sub New(ByVal sectionName)
        SectionType = BinaryResources.GetInt(2)
        Name = sectionName
        ConcreteId = 0
        Depth = BinaryResources.GetSingle(15)
        ParametrizationConcreteSection()
    End Sub

#Region "sismic input"

    ''' <summary>
    ''' Clamps ConcreteId to the last index of CountryLookup.Project3D.Concrete, so an id from a
    ''' longer material list falls back to the last entry; for example, id 7 with entries 0 to 4
    ''' becomes 4. Math.Min leaves negative ids unchanged.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        ConcreteId = Math.Min(ConcreteId, UBound(CountryLookup.Project3D.Concrete))
    End Function

#End Region
#Region "CSI Data Transfer"

    Public Overrides Function getE()
        Return Beam.E
    End Function

    ''' <summary>
    ''' Second moment of area about the bending axis. Radial mode models a circular hollow section
    ''' interpolated by r between NonHelicalSections(g) (r = 0) and this Beam (r = 1), then
    ''' subtracts the inner circle from the outer, each π·D⁴/64. Otherwise Ixx and Iyy are rotated
    ''' by Beam.Rotation with the Mohr transformation: for Ixx = 100 and Iyy = 20, rotation 0 gives
    ''' 100 and rotation 90° gives 60 + 40·cos 180° = 20.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal r As Single = 1, Optional ByVal g As Integer = 0, Optional ByVal RadialDisplacement As Boolean = False)
        Dim rad As Single = Beam.Rotation * Math.PI / 180
        If RadialDisplacement Then
            ' Example: r = 0.5, base D = 100 and beam D = 200 give A0 = 150; k blends the two wall
            ' thicknesses the same way.
            Dim A0 As Single = r * (Beam.D - CountryLookup.NonHelicalSections(g).D) + CountryLookup.NonHelicalSections(g).D
            Dim k As Single = (r * (-CountryLookup.NonHelicalSections(g).tP + Beam.tP)) + CountryLookup.NonHelicalSections(g).tP

            Return Math.PI * (A0 ^ 4) / 64.0 - Math.PI * ((A0 - k * 2) ^ 4) / 64.0

        Else
            Return (Beam.Ixx + Beam.Iyy) / 2.0 + (Beam.Ixx - Beam.Iyy) / 2.0 * Math.Cos(2 * rad)
        End If
    End Function
    ''' <summary>
    ''' Same as getI but about the perpendicular axis. The extra π/2 flips the sign of the cosine
    ''' term, so at rotation 0 this returns Iyy while getI returns Ixx, and outside radial mode the
    ''' two always sum to Ixx + Iyy. In radial mode it returns the same value as getI.
    ''' </summary>
    Public Function getIz(Optional ByVal r As Single = 1, Optional ByVal g As Integer = 0, Optional ByVal RadialDisplacement As Boolean = False)
        Dim rad As Single = Math.PI / 2.0 + Beam.Rotation * Math.PI / 180
        If RadialDisplacement Then
            Dim A0 As Single = r * (Beam.D - CountryLookup.NonHelicalSections(g).D) + CountryLookup.NonHelicalSections(g).D
            Dim k As Single = (r * (-CountryLookup.NonHelicalSections(g).tP + Beam.tP)) + CountryLookup.NonHelicalSections(g).tP

            Return Math.PI * (A0 ^ 4) / 64.0 - Math.PI * ((A0 - k * 2) ^ 4) / 64.0

        Else
            Return (Beam.Ixx + Beam.Iyy) / 2.0 + (Beam.Ixx - Beam.Iyy) / 2.0 * Math.Cos(2 * rad)
        End If
    End Function
    ''' <summary>
    ''' Axial area with concrete converted to steel by the ratio Concrete(ConcreteId).E / Beam.E;
    ''' the bearing flag is not read. When the concrete diameter reaches the steel diameter, only
    ''' the concrete outside the steel (full circle minus steel area) is added. When it is smaller
    ''' but positive, the whole concrete circle is added. Example: steel area 10, concrete circle 50
    ''' and ratio 0.1 give 10 + 0.1·(50 − 10) = 14.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal bearing As Boolean = False, Optional ByVal r As Single = 1, Optional ByVal g As Integer = 0, Optional ByVal RadialDisplacement As Boolean = False)
        Dim Areaconc As Single = 0
        If RadialDisplacement Then
            Dim A0 As Single = r * (Beam.D - CountryLookup.NonHelicalSections(g).D) + CountryLookup.NonHelicalSections(g).D
            Dim k As Single = (r * (-CountryLookup.NonHelicalSections(g).tP + Beam.tP)) + CountryLookup.NonHelicalSections(g).tP

            Areaconc = (Math.PI * (A0 ^ 2) / 4 - Math.PI * ((A0 - k * 2) ^ 2) / 4)
            ' Concrete diameter, interpolated by r between the base section diameter and Depth
            ' like A0. Setting it to 0 when there is no concrete section makes both branches below
            ' skip.
            Dim Awc As Single = (r * (-CountryLookup.NonHelicalSections(g).D + Depth)) + CountryLookup.NonHelicalSections(g).D
            If Not HasConcreteSection Then Awc = 0
            If (Awc >= A0) Then
                Areaconc = Areaconc + CountryLookup.Concrete(ConcreteId).E / Beam.E * (Math.PI * (Awc ^ 2) / 4 - Areaconc)
            ElseIf (Awc < A0) And (Awc > 0) Then
                Areaconc = Areaconc + CountryLookup.Concrete(ConcreteId).E / Beam.E * (Math.PI * (Awc ^ 2) / 4)
            End If

            Return Areaconc
        Else
            Areaconc = Beam.A
            If HasConcreteSection Then
                If (Depth >= Beam.D) Then
                    Areaconc = Areaconc + CountryLookup.Concrete(ConcreteId).E / Beam.E * (Math.PI * (Depth ^ 2) / 4 - Areaconc)
                ElseIf (Depth < Beam.D) And (Depth > 0) Then
                    Areaconc = Areaconc + CountryLookup.Concrete(ConcreteId).E / Beam.E * (Math.PI * (Depth ^ 2) / 4)
                End If

            End If
            Return Areaconc
        End If

    End Function

    ''' <summary>
    ''' Contact or bearing area, with no modulus ratio applied. Without bearing it is the steel area
    ''' plus any concrete circle. With bearing it is the area enclosed by the profile outline,
    ''' chosen by Beam.Type. A concrete diameter at least as large as the steel one replaces the
    ''' result with the full concrete circle.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal bearing As Boolean = False, Optional ByVal r As Single = 1, Optional ByVal g As Integer = 0, Optional ByVal RadialDisplacement As Boolean = False)
        Dim Areaconc As Single
        Dim Awc As Single
        If RadialDisplacement Then
            Dim A0 As Single = r * (Beam.D - CountryLookup.NonHelicalSections(g).D) + CountryLookup.NonHelicalSections(g).D
            Dim k As Single = (r * (-CountryLookup.NonHelicalSections(g).tP + Beam.tP)) + CountryLookup.NonHelicalSections(g).tP

            Areaconc = (Math.PI * (A0 ^ 2) / 4 - Math.PI * ((A0 - k * 2) ^ 2) / 4)
            Awc = (r * (-CountryLookup.NonHelicalSections(g).D + Depth)) + CountryLookup.NonHelicalSections(g).D ' è il diametro del cls
            If Not HasConcreteSection Then Awc = 0


            ' In bearing mode the hollow annulus is replaced by the full outer circle of A0, so
            ' the inner void counts as area.
            If bearing Then

                Areaconc = Math.PI * (A0 ^ 2) / 4

            End If


            If (Awc >= A0) Then
                Areaconc = (Math.PI * (Awc ^ 2) / 4)
            ElseIf (Awc < A0) And (Awc > 0) Then
                If Not bearing Then
                    Areaconc = Areaconc + Math.PI * (Awc ^ 2) / 4
                End If

            End If
            Return Areaconc
        Else
            Areaconc = Beam.A
            If bearing And Beam.Type = BinaryResources.GetInt(0) Then
                Areaconc = Math.PI * (Beam.D ^ 2) / 4
            End If
            If bearing And Beam.Type = BinaryResources.GetInt(3) Then
                Areaconc = (Beam.D ^ 2)
            End If
            If bearing And Beam.Type = 0 Then
                Areaconc = Beam.D * Beam.bf
            End If
            If bearing And Beam.Type = BinaryResources.GetInt(2) Then
                Areaconc = Beam.D * Beam.bf
            End If
            ' This branch adds the area between the flanges, (bf − tw)·(D − 2·tf), to whatever was
            ' set before. For example, bf 200, tw 10, D 300 and tf 15 add 190·270 = 51300.
            If bearing And Beam.Type = BinaryResources.GetInt(21) Then
                Areaconc = Areaconc + ((Beam.bf - Beam.tw) * (Beam.D - Beam.tf * 2))
            End If
            If HasConcreteSection Then
                If (Depth >= Beam.D) Then
                    Areaconc = Math.PI * (Depth ^ 2) / 4
                ElseIf ((Depth < Beam.D) And (Depth > 0)) AndAlso (Not bearing Or Beam.Type = 0) Then
                    Areaconc = Areaconc + Math.PI * (Depth ^ 2) / 4
                End If
            End If
            Return Areaconc
        End If


    End Function
    ''' <summary>
    ''' Extra bearing area beyond the steel itself. It is 0 when a concrete section exists or
    ''' bearing is not requested. Otherwise it is the enclosed area from the same Type rules as
    ''' getAbearing, minus Beam.A. For example, the circle-formula type with D = 0.3 and A = 0.01
    ''' gives π·0.09/4 − 0.01 ≈ 0.0607.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional ByVal bearing As Boolean = False)

        If HasConcreteSection Then
            Return 0
        Else
            If Not bearing Then
                Return 0
            Else
                Dim Areaconc As Double

                Areaconc = Beam.A
                If Beam.Type = BinaryResources.GetInt(0) Then
                    Areaconc = Math.PI * (Beam.D ^ 2) / 4
                End If
                If Beam.Type = BinaryResources.GetInt(3) Then
                    Areaconc = (Beam.D ^ 2)
                End If
                If Beam.Type = 0 Then
                    Areaconc = Beam.D * Beam.bf
                End If

                If Beam.Type = BinaryResources.GetInt(2) Then
                    Areaconc = Beam.D * Beam.bf
                End If
                If Beam.Type = BinaryResources.GetInt(21) Then

                    Areaconc = Areaconc + ((Beam.bf - Beam.tw) * (Beam.D - Beam.tf * 2))

                End If

                Return Areaconc - Beam.A
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds an ElasticSection from scaled properties: Density scales area and mass,
    ''' ElasticityEffectiveness scales E, SSIEffect scales both inertias, and Diameter scales both
    ''' widths. In radial mode Q serves as the interpolation factor r and g as the base section
    ''' index. In the other branch radial interpolation is off, so the 0 passed as r has no effect.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal Neigh, ByVal Density, ByVal Diameter, ByVal ElasticityEffectiveness, ByVal SSIEffect, Optional ByVal RadialDisplacement = False, Optional ByRef g = 0, Optional ByRef Q = 1)
        Dim cElSec As New ElasticSection

        If RadialDisplacement Then
            cElSec.inputElastic(Neigh, Density * getA(True, Q, g, True), ElasticityEffectiveness * getE, SSIEffect * getI(Q, g, True), SSIEffect * getIz(Q, g, True), Density * getMass, Diameter * getD(Q, g, True), Diameter * getDside(Q, g, True))
        Else
            cElSec.inputElastic(Neigh, Density * getA(, 0),
                                ElasticityEffectiveness * getE, SSIEffect * getI(0, 0),
                                SSIEffect * getIz(0, 0),
                                Density * getMass,
                                Diameter * getD(, 0),
                                Diameter * getDside(0, 0))
        End If
        Return cElSec
    End Function
    ''' <summary>
    ''' Returns the code GetInt(0) only when a concrete section exists and Depth exceeds the
    ''' governing profile dimension (bf for Type 0, D otherwise); every other path returns 0.
    ''' </summary>
    Public Overrides Function getExternalMaterial()


        If HasConcreteSection Then

            Dim minPerimeter As Single
            If Beam.Type = 0 Then
                minPerimeter = Beam.bf
            Else
                minPerimeter = Beam.D
            End If

            If Depth > minPerimeter Then

                Return BinaryResources.GetInt(0)

            Else
                Return 0

            End If
        End If
        Return 0
    End Function
    Public Function getTp()
        Return Beam.tP
    End Function

    ''' <summary>
    ''' Overall width used for diameter-based values. Radial mode interpolates the diameter by r and
    ''' never returns less than Depth. Otherwise, for the listed types, the projected width of the
    ''' rotated rectangle is bf·|cos| + D·|sin|; for example, bf 200 and D 300 at 90° give 300.
    ''' Other types use D, and a concrete section widens the result to Depth when Depth is larger.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal r As Single = 1, Optional ByVal g As Integer = 0, Optional ByVal RadialDisplacement As Boolean = False)
        If RadialDisplacement Then
            Return Math.Max(CSng((r * (Beam.D - CountryLookup.NonHelicalSections(g).D)) + CountryLookup.NonHelicalSections(g).D), Depth)

        Else
            Dim dCalc As Single
            If Beam.Type = 0 Or Beam.Type = BinaryResources.GetInt(2) Or Beam.Type = BinaryResources.GetInt(3) Then
                Dim rad As Single = Beam.Rotation * (Math.PI / 180)
                dCalc = Beam.bf * Math.Abs(Math.Cos(rad)) + Beam.D * Math.Abs(Math.Sin(rad))
            Else
                dCalc = Beam.D
            End If
            If HasConcreteSection Then
                Return Math.Max(Depth, dCalc)
            Else
                Return dCalc
            End If

        End If

    End Function

    ''' <summary>
    ''' Taper angle in degrees, computed only for type GetInt(0) with Ridotto true. It is the
    ''' arctangent of the diameter difference between NonHelicalSections(sect) and this beam,
    ''' divided by GetInt(3) and by GeneralInfo.z·g. Every other case returns 0.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef Ridotto As Object = False, Optional ByRef sect As Object = 0, Optional ByRef g As Object = 0)

        If (Beam.Type = BinaryResources.GetInt(0)) And Ridotto Then
            Return 180 / Math.PI * Math.Atan((CountryLookup.NonHelicalSections(sect).D - Beam.D) / BinaryResources.GetInt(3) / (MOD_3D_Project.GeneralInfo.z * g))
        Else
            Return 0
        End If

    End Function

#End Region

End Class
