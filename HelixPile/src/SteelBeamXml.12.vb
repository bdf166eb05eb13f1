Partial Friend Module SteelBeamXml

    ''' <summary>
    ''' Derives an I/H section's remaining properties from D, bf, tf and tw, overwriting whatever T,
    ''' A and the later fields held. For bf 10, D 12, tf 1 and tw 0.5, T becomes 10 and A becomes
    ''' 2·(1·10) + 10·0.5 = 25.
    ''' </summary>
    Public Sub SetHsteelBeamProperties(ByRef section As SteelBeamSection)

        section.T = section.D - 2 * section.tf
        section.A = (section.tf * section.bf) * 2 + (section.T * section.tw)

        ' The strong-axis inertia is the full bf by D rectangle minus the two side voids, taken
        ' together as one (bf − tw) by T rectangle.
        section.Ixx = RectIxx(section.bf, section.D) - RectIxx(section.bf - section.tw, section.T)
        section.Iyy = 2 * RectIxx(section.tf, section.D) + RectIxx(section.T, section.tw)
        ' Each elastic modulus divides its inertia by the distance to the extreme fibre: half the
        ' depth for x and half the flange width for y.
        section.Sxx = section.Ixx / (0.5 * section.D)
        section.Syy = section.Iyy / (0.5 * section.bf)

        ' The strong-axis plastic modulus uses the same outer-minus-voids subtraction with the
        ' plastic-modulus helper.
        section.Zxx = RectZxx(section.bf, section.D) - RectZxx(section.bf - section.tw, section.T)
        section.Zyy = 2 * RectZxx(section.tf, section.D) + RectZxx(section.T, section.tw)
        section.J = Math.Sqrt(((section.Ixx) ^ 2) + ((section.Iyy) ^ 2))
        section.rX = Math.Sqrt(section.Ixx / section.A)
        section.rY = Math.Sqrt(section.Ixx / section.A)
        section.rT = Math.Sqrt(section.J / section.A)
        section.Cw = section.J * 8

    End Sub

    Public Class BoxSectionCalculator

        ''' <summary>
        ''' SteelBeamSection is a Structure, so section arrives as a copy and is never altered. The
        ''' result is a separate value that the caller must store.
        ''' </summary>
        Public Shared Function CalculateDoubleHBoxSection(section As SteelBeamSection, Optional isWelded As Boolean = True) As SteelBeamSection
            ' Create the new box section
            Dim boxStrong As New SteelBeamSection

            ' Copy basic properties
            boxStrong.E = section.E
            boxStrong.Fy = section.Fy
            boxStrong.Standard = section.Standard
            boxStrong.MyColor = section.MyColor
            boxStrong.IsCustom = False
            boxStrong.IsComposite = False
            boxStrong.Type = section.Type
            boxStrong.IsWelded = isWelded

            ' Set box type and name
            boxStrong.DES = "Box " & section.DES & ""
            ' The box is named by prefixing "2" to the source Name. Section is cleared, so it no
            ' longer refers to a catalogue designation.
            boxStrong.Name = "2" & section.Name
            boxStrong.Section = ""

            ' Calculate box dimensions based on the I section
            CalculateBoxGeometry(boxStrong, section)

            ' Calculate section properties
            CalculateBoxSectionProperties(boxStrong, section)

            ' Calculate strength properties
            CalculateBoxStrengthProperties(boxStrong, section)

            Return boxStrong
        End Function

        ''' <summary>
        ''' Depth, thicknesses, T and k are carried over, while width, area and weight are doubled.
        ''' A source with bf 10 and A 25 gives a box with bf 20 and A 50.
        ''' </summary>
        Private Shared Sub CalculateBoxGeometry(ByRef box As SteelBeamSection, ByVal source As SteelBeamSection)

            box.D = source.D ' Total depth
            box.bf = 2 * source.bf ' Two I sections side by side
            box.tf = source.tf ' Same flange thickness
            box.tw = source.tw ' Same web thickness
            box.T = source.T ' Clear distance between flanges
            box.k = source.k ' Fillet dimension
            box.A = 2 * source.A ' Two I sections
            box.W = 2 * source.W ' Two I sections
        End Sub

        ''' <summary>
        ''' Treats the box as a hollow rectangle of BfT by Dc with wall tf on all four sides, then
        ''' adds the two inner webs. For the source above, DI is 10 and BI is 18. Ixx is 20·12³/12 −
        ''' 18·10³/12 = 2880 − 1500 = 1380, and the webs add 2·0.5·10³/12 ≈ 83.3, giving about
        ''' 1463.3.
        ''' </summary>
        Private Shared Sub CalculateBoxSectionProperties(ByRef box As SteelBeamSection, ByVal source As SteelBeamSection)
            Dim Dc As Double = box.D
            Dim BfT As Double = box.bf
            Dim tfT As Double = box.tf
            Dim DI As Double = Dc - 2 * tfT
            Dim BI As Double = BfT - 2 * tfT
            Dim Ixl As Double = BfT * Dc ^ 3 / 12
            Dim Ixr As Double = BI * DI ^ 3 / 12
            box.Ixx = Ixl - Ixr

            ' Each inner web is placed at source.bf minus half the web thickness from the centre,
            ' which is 9.75 for bf 10 and tw 0.5.
            Dim BfEff As Double = source.bf - source.tw / 2
            Dim Ixl1 As Double = 2 * (source.tw * source.T ^ 3 / 12)
            box.Ixx += Ixl1
            Dim Iyl As Double = Dc * BfT ^ 3 / 12
            Dim Iyr As Double = DI * BI ^ 3 / 12
            box.Iyy = Iyl - Iyr

            ' The two webs sit at −BfEff and +BfEff, and squaring makes both offsets equal. Each
            ' web adds its own T·tw³/12 plus T·tw·BfEff² by the parallel-axis rule.
            For i As Integer = 0 To 1
                Dim yi As Double = If(i = 0, -BfEff, BfEff)
                Dim Iyl1 As Double = source.T * source.tw ^ 3 / 12
                Dim Iyr1 As Double = source.T * source.tw
                box.Iyy += Iyl1 + Iyr1 * (yi ^ 2)
            Next

            ' The elastic moduli use half the box depth for x and half the doubled width for y.
            box.Sxx = (box.Ixx / (Dc / 2))
            box.Syy = (box.Iyy / (BfT / 2))

            box.rX = Math.Sqrt(box.Ixx / box.A)
            box.rY = Math.Sqrt(box.Iyy / box.A)
            ' rT combines the two radii as the root of the sum of their squares.
            box.rT = Math.Sqrt(box.rX ^ 2 + box.rY ^ 2)

            ' The torsion and plastic steps read only geometry, not the inertias. Their order
            ' relative to each other therefore does not change the result.
            CalculateBoxTorsionalProperties(box, source)

            ' Calculate plastic modulus
            CalculateBoxPlasticModuli(box, source)
        End Sub

        ''' <summary>
        ''' Applies the closed thin-walled torsion constant J = 4·Am²·t / perimeter, measured on the
        ''' wall centreline. For DI 10, BI 18 and tf 1, Am = 11·19 = 209 and the perimeter is 60, so
        ''' J = 4·43681/60 ≈ 2912.1. The warping constant is set to zero for the closed box.
        ''' </summary>
        Private Shared Sub CalculateBoxTorsionalProperties(ByRef box As SteelBeamSection, ByVal source As SteelBeamSection)
            Dim Dc As Double = box.D
            Dim BfT As Double = box.bf
            Dim tfT As Double = box.tf
            Dim DI As Double = Dc - 2 * tfT
            Dim BI As Double = BfT - 2 * tfT
            Dim S12 As Double = (DI + tfT) * (BI + tfT)
            Dim S1 As Double = 2 * (DI + tfT + (BI + tfT))
            box.J = 4 * (S12 ^ 2) * tfT / S1
            box.Cw = 0
        End Sub

        ''' <summary>
        ''' Zpli is the area of one half of the hollow rectangle plus a web term, and it is
        ''' multiplied by twice a lever of Dc/4. For BfT 20, Dc 12, tf 1 and tw 0.5: Zpli = 120 − 90
        ''' + 1.5 = 31.5, so Zxx = 2·31.5·3 = 189.
        ''' </summary>
        Private Shared Sub CalculateBoxPlasticModuli(ByRef box As SteelBeamSection, ByVal source As SteelBeamSection)

            Dim Dc As Double = box.D
            Dim BfT As Double = box.bf
            Dim tfT As Double = box.tf

            ' Zxx calculation
            Dim Zpli As Double = BfT * Dc / 2 - (BfT - 2 * tfT) * (Dc / 2 - tfT)
            Zpli += source.tw * Dc / 4
            Dim yyi As Double = Dc / 4
            box.Zxx = 2 * Zpli * yyi

            ' Zyy calculation
            Dim ZpliX As Double = Dc * BfT / 2 - (Dc - 2 * tfT) * (BfT / 2 - tfT)
            ' For the y axis, both webs add their full area T·tw before the same doubled
            ' quarter-width lever is applied.
            ZpliX += source.T * source.tw
            Dim zpli2 As Double = BfT / 4
            box.Zyy = 2 * ZpliX * zpli2
        End Sub

        ''' <summary>
        ''' Capacities are modulus times Fy, so their units follow whatever units Z, S and Fy carry.
        ''' They are only valid after the moduli above are set.
        ''' </summary>
        Private Shared Sub CalculateBoxStrengthProperties(ByRef box As SteelBeamSection, ByVal source As SteelBeamSection)

            ' Calculate basic plastic capacities
            box.PlasticMomentX = box.Zxx * box.Fy
            box.PlasticMomentY = box.Zyy * box.Fy
            box.ElasticMomentX = box.Sxx * box.Fy
            box.ElasticMomentY = box.Syy * box.Fy

            ' Check compactness for web
            CheckBoxCompactness(box)
        End Sub

        ''' <summary>
        ''' Classifies each wall by its clear width over thickness against 3.76·√(E/Fy). A ratio up
        ''' to the limit gives 0, up to 1.6 times the limit gives 1, and beyond that gives Slender.
        ''' With E 29000 and Fy 50, the limit is about 90.6 and the non-compact band ends near
        ''' 144.9. A box 12 deep with tf 1 has a web ratio of 10, which gives 0.
        ''' </summary>
        Private Shared Sub CheckBoxCompactness(ByRef box As SteelBeamSection)
            ' Web compactness check
            Dim webRatio As Double = (box.D - 2 * box.tf) / box.tf
            ' Fy of zero makes E/Fy infinite, so the limit is infinite and the wall is classed 0.
            Dim webLimit As Double = 3.76 * Math.Sqrt(box.E / box.Fy)

            If webRatio <= webLimit Then
                box.WebIsCompact = 0
                box.WebIsCompactB = 0
            ElseIf webRatio <= 1.6 * webLimit Then
                box.WebIsCompact = 1
                box.WebIsCompactB = 1
            Else
                box.WebIsCompact = PhysicsType.Slender
                box.WebIsCompactB = PhysicsType.Slender
            End If

            ' Flange compactness check
            Dim flangeRatio As Double = (box.bf - 2 * box.tf) / box.tf
            ' The flange uses the same limit as the web, applied to the clear width bf − 2tf. For
            ' bf 20 and tf 1 that ratio is 18.
            Dim flangeLimit As Double = 3.76 * Math.Sqrt(box.E / box.Fy)

            If flangeRatio <= flangeLimit Then
                box.FlangeIsCompact = 0
                box.FlangeIsCompactB = 0
            ElseIf flangeRatio <= 1.6 * flangeLimit Then
                box.FlangeIsCompact = 1
                box.FlangeIsCompactB = 1
            Else
                box.FlangeIsCompact = PhysicsType.Slender
                box.FlangeIsCompactB = PhysicsType.Slender
            End If

        End Sub

        ''' <summary>
        ''' Runs every check rather than stopping at the first failure, and returns all messages
        ''' joined by newlines. An empty string means every check passed, so callers test for
        ''' String.Empty, not Nothing.
        ''' </summary>
        Public Shared Function ValidateInputs(section As SteelBeamSection) As String
            Dim errors As New List(Of String)()
            ' Existing validation
            If section.bf <= 0 OrElse section.D <= 0 Then
                errors.Add("Box dimensions must be greater than 8 mm.")
            End If

            If section.tf <= 0 OrElse section.tw <= 0 Then
                errors.Add("Box wall thickness must be greater than 8 mm.")
            End If

            If section.A <= 0 Then
                errors.Add("Box section area must be greater than 8 mm².")
            End If

            ' This is a proportion check: width below a quarter of the depth is flagged. For
            ' example, D 12 needs bf of at least 3.
            If section.bf < section.D / 4 Then
                errors.Add("Box width should be at least L/15 for proper proportioning.")
            End If

            If errors.Count > 0 Then
                Return String.Join(vbNewLine, errors)
            Else
                Return String.Empty
            End If

        End Function

        Public Shared Function GetInternalBoxDimensions(section As SteelBeamSection) As (Width As Double, Height As Double)
            Dim internalBoxWidth As Double = section.D - 2 * section.tf
            Dim internalBoxHeight As Double = 2 * section.bf - 2 * section.tf
            Return (internalBoxWidth, internalBoxHeight)
        End Function

    End Class

    ''' <summary>
    ''' Value type: assignment and ByVal passing copy every field. This is why the helpers that
    ''' change a section take it ByRef, and why CalculateDoubleHBoxSection returns a new value.
    ''' </summary>
    Public Structure SteelBeamSection
        Public DES As String
        Public Name As String
        Public Section As String
        Public Type As Integer
        Public IsCustom As Boolean
        Public IsComposite As Boolean
        Public WebIsCompact As Integer
        Public WebIsCompactB As Integer
        Public FlangeIsCompact As Integer
        Public FlangeIsCompactB As Integer
        Public MyColor As Color
        Public Rotation As Double
        Public IsFlat As Boolean
        Public E As Double
        Public Ixx As Double
        Public Iyy As Double
        Public Sxx As Double
        Public Syy As Double
        Public A As Double
        Public D As Double
        Public tP As Double
        Public bf As Double
        Public tf As Double
        Public tw As Double
        Public T As Double
        Public k As Double
        Public Fy As Double
        Public Fall As Double
        Public Fmax As Double
        Public rX As Double
        Public rY As Double
        Public rT As Double
        Public J As Double
        Public W As Double
        Public Cw As Double
        Public Zxx As Double
        Public Zyy As Double
        Public Standard As Integer
        Public IsSlender As Boolean
        Public IsWelded As Boolean
        Public IsColdFormed As Boolean
        Public BoxWidth As Double
        Public CornerRadius As Double
        Public DepthRatio As Double
        Public ElasticModulusRatio As Double
        Public FlexuralStiffness As Double
        Public Ac As Double
        Public ShearArea As Double
        Public Ec As Double
        Public PlasticMomentX As Double
        Public PlasticMomentY As Double
        Public ElasticMomentX As Double
        Public ElasticMomentY As Double
        Public WarpingRatio As Double
        Public FyRebar As Double
        Public IsSeismic As Boolean
        ''' <summary>Values of Type (I/H shape 0, box 2, as the section drawings number them)</summary>
        Public Enum Profile As Integer
            I = 0
            box = 2
        End Enum
        ''' <summary>
        ''' Values of Type for which a strut connection has a stub (ConnectionLayout.HasStubConnection):
        ''' no section (-1) and the waling stub, numbered after the section drawings' codes 0-3
        ''' (guess: no file gives these numbers).
        ''' </summary>
        Public Enum GeneralType As Integer
            GT_NONE = -1
            GT_WalingStub = 4
        End Enum
    End Structure

    ''' <summary>
    ''' Values of SteelBeamSection.Type that the BS 5950 classification selects on. I/H 0, CHS 1,
    ''' RHS 2 and channel 3 are the numbers the same code's effective moduli (GetEffectiveZxx) and
    ''' the section drawings use; no file numbers the others, which follow in the order the
    ''' classification names them.
    ''' </summary>
    Public Enum SectionType As Integer
        I_Section = 0
        H_Section = 0
        CHS = 1
        RHS = 2
        Channel = 3
        Rectangular_plate_section = 5
        Solid_Square_bar = 6
        I_Section_Welded = 7
        H_Section_Welded = 8
        Plate_Girder = 9
        Channel_Welded = 10
    End Enum

    Public Structure BeamCheckData
        Public Section8 As StrutFunctions.StrutSection
        Public AppliedLoad As Double
        Public PhiFactor As Double
        Public IsBraced As Boolean
        Public IsSwayFrame As Boolean
        Public Lx As Double
        Public Ly As Double
        Public Lb As Double
        Public Ltotal As Double
        Public Eccentricity As Double
        Public FlexuralCapacity As Double
        Public ShearCapacity As Double
        Public Kx As Double
        Public Ky As Double
        Public StressCheck As Double
        Public ShearDemand As Double
        Public MomentDemand As Double
        Public AxialDemand As Double
        Public Pa As Double
        Public SlendernessRatio As Double
        Public TorsionalDemand As Double
        Public GoverningClause As String
        Public CheckCode As Integer
        Public Utilization As Double
        Public Deflection As Double
        Public StressCheckV As Double
        Public ClassCode As Integer
        Public IsLocalBuckling As Boolean
        Public HasOverstress As Boolean
        Public Overstress As Double
        Public MaX, MaY, VcapXX, VcapYY, Cb, CmX, CmY, AnA, AnB As Double
        Public IncludeWeight, UseAngleA As Boolean
        Public SteelCode, SteelIndex As Integer
    End Structure

    ''' <summary>Element slenderness class (0 and 1 set by the compact and non-compact branches)</summary>
    Private Enum PhysicsType
        Slender = 2
    End Enum
End Module
