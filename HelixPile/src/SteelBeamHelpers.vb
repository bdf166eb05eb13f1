' Copies, measures, builds and serializes steel beam and concrete section records. Two routines
' copy SteelBeamSection properties one by one onto an existing target, and a third builds a new
' PositionedSteelBeam from another. A perimeter routine and a pipe property routine branch on
' numeric Type codes, and a factory turns a ConcreteSection into a section object by its Type. Two
' write and read pairs handle positioned beams and reinforcement layers in XML, passing nested
' content on to SteelBeamXml and SlabDesign. Option Compare Text makes the readers' Select Case
' name matches ignore letter case.
Option Compare Text

Imports CountryLookup.Project3D

Friend Module SteelBeamHelpers

    ''' <summary>
    ''' Copies each listed property from BeamB onto BeamA, field by field, so BeamB is the source
    ''' despite the parameter order. A property left out of this list keeps BeamA's old value.
    ''' </summary>
    Friend Sub copySteelBeams(ByVal BeamA As SteelBeamXml.SteelBeamSection, ByVal BeamB As SteelBeamXml.SteelBeamSection)
        BeamA.DES = BeamB.DES
        BeamA.Name = BeamB.Name
        BeamA.Section = BeamB.Section
        BeamA.Type = BeamB.Type
        BeamA.IsCustom = BeamB.IsCustom
        BeamA.IsComposite = BeamB.IsComposite
        BeamA.WebIsCompact = BeamB.WebIsCompact
        BeamA.WebIsCompactB = BeamB.WebIsCompactB
        BeamA.FlangeIsCompact = BeamB.FlangeIsCompact
        BeamA.FlangeIsCompactB = BeamB.FlangeIsCompactB
        BeamA.MyColor = BeamB.MyColor
        BeamA.Rotation = BeamB.Rotation
        BeamA.IsFlat = BeamB.IsFlat
        BeamA.E = BeamB.E
        BeamA.Ixx = BeamB.Ixx
        BeamA.Iyy = BeamB.Iyy
        BeamA.Sxx = BeamB.Sxx
        BeamA.Syy = BeamB.Syy
        BeamA.A = BeamB.A
        BeamA.D = BeamB.D
        BeamA.tP = BeamB.tP
        BeamA.bf = BeamB.bf
        BeamA.tf = BeamB.tf
        BeamA.tw = BeamB.tw
        BeamA.T = BeamB.T
        BeamA.k = BeamB.k
        BeamA.Fy = BeamB.Fy
        BeamA.Fall = BeamB.Fall
        BeamA.Fmax = BeamB.Fmax
        BeamA.rX = BeamB.rX
        BeamA.rY = BeamB.rY
        BeamA.rT = BeamB.rT
        BeamA.J = BeamB.J
        BeamA.W = BeamB.W
        BeamA.Cw = BeamB.Cw
        BeamA.Zxx = BeamB.Zxx
        BeamA.Zyy = BeamB.Zyy
        BeamA.Standard = BeamB.Standard
        BeamA.IsSlender = BeamB.IsSlender
        BeamA.IsWelded = BeamB.IsWelded
        BeamA.IsColdFormed = BeamB.IsColdFormed

    End Sub

    ''' <summary>
    ''' Same property list as copySteelBeams, but the target is the SteelSection inside a
    ''' PositionedSteelBeam; CentroidX, CentroidY and IsInterior are not touched.
    ''' </summary>
    Friend Sub copySteelBeam(ByRef SteelBeamA As SectionModule.PositionedSteelBeam, ByRef SteelBeamB As SteelBeamXml.SteelBeamSection)

        SteelBeamA.SteelSection.DES = SteelBeamB.DES
        SteelBeamA.SteelSection.Name = SteelBeamB.Name
        SteelBeamA.SteelSection.Section = SteelBeamB.Section
        SteelBeamA.SteelSection.Type = SteelBeamB.Type
        SteelBeamA.SteelSection.IsCustom = SteelBeamB.IsCustom
        SteelBeamA.SteelSection.IsComposite = SteelBeamB.IsComposite
        SteelBeamA.SteelSection.WebIsCompact = SteelBeamB.WebIsCompact
        SteelBeamA.SteelSection.WebIsCompactB = SteelBeamB.WebIsCompactB
        SteelBeamA.SteelSection.FlangeIsCompact = SteelBeamB.FlangeIsCompact
        SteelBeamA.SteelSection.FlangeIsCompactB = SteelBeamB.FlangeIsCompactB
        SteelBeamA.SteelSection.MyColor = SteelBeamB.MyColor
        SteelBeamA.SteelSection.Rotation = SteelBeamB.Rotation
        SteelBeamA.SteelSection.IsFlat = SteelBeamB.IsFlat
        SteelBeamA.SteelSection.E = SteelBeamB.E
        SteelBeamA.SteelSection.Ixx = SteelBeamB.Ixx
        SteelBeamA.SteelSection.Iyy = SteelBeamB.Iyy
        SteelBeamA.SteelSection.Sxx = SteelBeamB.Sxx
        SteelBeamA.SteelSection.Syy = SteelBeamB.Syy
        SteelBeamA.SteelSection.A = SteelBeamB.A
        SteelBeamA.SteelSection.D = SteelBeamB.D
        SteelBeamA.SteelSection.tP = SteelBeamB.tP
        SteelBeamA.SteelSection.bf = SteelBeamB.bf
        SteelBeamA.SteelSection.tf = SteelBeamB.tf
        SteelBeamA.SteelSection.tw = SteelBeamB.tw
        SteelBeamA.SteelSection.T = SteelBeamB.T
        SteelBeamA.SteelSection.k = SteelBeamB.k
        SteelBeamA.SteelSection.Fy = SteelBeamB.Fy
        SteelBeamA.SteelSection.Fall = SteelBeamB.Fall
        SteelBeamA.SteelSection.Fmax = SteelBeamB.Fmax
        SteelBeamA.SteelSection.rX = SteelBeamB.rX
        SteelBeamA.SteelSection.rY = SteelBeamB.rY
        SteelBeamA.SteelSection.rT = SteelBeamB.rT
        SteelBeamA.SteelSection.J = SteelBeamB.J
        SteelBeamA.SteelSection.W = SteelBeamB.W
        SteelBeamA.SteelSection.Cw = SteelBeamB.Cw
        SteelBeamA.SteelSection.Zxx = SteelBeamB.Zxx
        SteelBeamA.SteelSection.Zyy = SteelBeamB.Zyy
        SteelBeamA.SteelSection.Standard = SteelBeamB.Standard
        SteelBeamA.SteelSection.IsSlender = SteelBeamB.IsSlender

        SteelBeamA.SteelSection.IsWelded = SteelBeamB.IsWelded
        SteelBeamA.SteelSection.IsColdFormed = SteelBeamB.IsColdFormed

    End Sub

    ''' <summary>
    ''' Builds a new PositionedSteelBeam instead of changing one, copying the centroid, the interior
    ''' flag and the same section properties. It writes straight into newbeam.SteelSection, so New
    ''' must leave that member ready to receive values. With no As clause, the result reaches
    ''' callers typed as Object.
    ''' </summary>
    Public Function copyPositionedSteelBeam(ByVal SteelBeamB As SectionModule.PositionedSteelBeam)
        Dim newbeam As New SectionModule.PositionedSteelBeam
        newbeam.CentroidX = SteelBeamB.CentroidX
        newbeam.CentroidY = SteelBeamB.CentroidY
        newbeam.IsInterior = SteelBeamB.IsInterior
        newbeam.SteelSection.DES = SteelBeamB.SteelSection.DES
        newbeam.SteelSection.Name = SteelBeamB.SteelSection.Name
        newbeam.SteelSection.Section = SteelBeamB.SteelSection.Section
        newbeam.SteelSection.Type = SteelBeamB.SteelSection.Type
        newbeam.SteelSection.IsCustom = SteelBeamB.SteelSection.IsCustom
        newbeam.SteelSection.IsComposite = SteelBeamB.SteelSection.IsComposite
        newbeam.SteelSection.WebIsCompact = SteelBeamB.SteelSection.WebIsCompact
        newbeam.SteelSection.WebIsCompactB = SteelBeamB.SteelSection.WebIsCompactB
        newbeam.SteelSection.FlangeIsCompact = SteelBeamB.SteelSection.FlangeIsCompact
        newbeam.SteelSection.FlangeIsCompactB = SteelBeamB.SteelSection.FlangeIsCompactB
        newbeam.SteelSection.MyColor = SteelBeamB.SteelSection.MyColor
        newbeam.SteelSection.Rotation = SteelBeamB.SteelSection.Rotation
        newbeam.SteelSection.IsFlat = SteelBeamB.SteelSection.IsFlat
        newbeam.SteelSection.E = SteelBeamB.SteelSection.E
        newbeam.SteelSection.Ixx = SteelBeamB.SteelSection.Ixx
        newbeam.SteelSection.Iyy = SteelBeamB.SteelSection.Iyy
        newbeam.SteelSection.Sxx = SteelBeamB.SteelSection.Sxx
        newbeam.SteelSection.Syy = SteelBeamB.SteelSection.Syy
        newbeam.SteelSection.A = SteelBeamB.SteelSection.A
        newbeam.SteelSection.D = SteelBeamB.SteelSection.D
        newbeam.SteelSection.tP = SteelBeamB.SteelSection.tP
        newbeam.SteelSection.bf = SteelBeamB.SteelSection.bf
        newbeam.SteelSection.tf = SteelBeamB.SteelSection.tf
        newbeam.SteelSection.tw = SteelBeamB.SteelSection.tw
        newbeam.SteelSection.T = SteelBeamB.SteelSection.T
        newbeam.SteelSection.k = SteelBeamB.SteelSection.k
        newbeam.SteelSection.Fy = SteelBeamB.SteelSection.Fy
        newbeam.SteelSection.Fall = SteelBeamB.SteelSection.Fall
        newbeam.SteelSection.Fmax = SteelBeamB.SteelSection.Fmax
        newbeam.SteelSection.rX = SteelBeamB.SteelSection.rX
        newbeam.SteelSection.rY = SteelBeamB.SteelSection.rY
        newbeam.SteelSection.rT = SteelBeamB.SteelSection.rT
        newbeam.SteelSection.J = SteelBeamB.SteelSection.J
        newbeam.SteelSection.W = SteelBeamB.SteelSection.W
        newbeam.SteelSection.Cw = SteelBeamB.SteelSection.Cw
        newbeam.SteelSection.Zxx = SteelBeamB.SteelSection.Zxx
        newbeam.SteelSection.Zyy = SteelBeamB.SteelSection.Zyy
        newbeam.SteelSection.Standard = SteelBeamB.SteelSection.Standard
        newbeam.SteelSection.IsWelded = SteelBeamB.SteelSection.IsWelded
        newbeam.SteelSection.IsColdFormed = SteelBeamB.SteelSection.IsColdFormed
        newbeam.SteelSection.IsSlender = SteelBeamB.SteelSection.IsSlender
        Return newbeam
    End Function

    ''' <summary>
    ''' Starts from a default value and replaces it only when BeamA.Type matches one of the branch
    ''' codes, so any other Type returns that default. tempperimeter is Single, so each Double
    ''' product is narrowed to Single before it is returned.
    ''' </summary>
    Public Function steelBeamPerimeter(ByVal BeamA As SteelBeamXml.SteelBeamSection)
        Dim tempperimeter As Single = BinaryResources.GetFloat(20)
        If BeamA.Type = BinaryResources.GetInt(0) Then  'xsection Pipe
            tempperimeter = BinaryResources.GetDouble(10) * BeamA.D
        ElseIf BeamA.Type = BinaryResources.GetInt(1) Or BeamA.Type = BinaryResources.GetInt(2) Then 'xsection box
            tempperimeter = BinaryResources.GetDouble(11) * (BeamA.D + BeamA.bf)
        ElseIf BeamA.Type = BinaryResources.GetInt(3) Then ' xsection channel
            ' The channel branch uses the same expression as the box branch, D plus bf times the
            ' same factor.
            tempperimeter = BinaryResources.GetDouble(11) * (BeamA.D + BeamA.bf)
        ElseIf BeamA.Type = BinaryResources.GetInt(21) Then    'xsection pile steel pipe
            ' Combines D, bf and tw; bf and tw are each divided by the same constant that scales
            ' D, so a thicker tw lowers the result.
            tempperimeter = BinaryResources.GetDouble(11) * BeamA.D + BinaryResources.GetDouble(15) * BeamA.bf + BinaryResources.GetDouble(15) * (BeamA.bf / BinaryResources.GetDouble(11) - BeamA.tw / BinaryResources.GetDouble(11))
        End If
        Return tempperimeter
    End Function


    ''' <summary>
    ''' Picks the section class from sec.Type, names it from sec.Name, and runs the same two steps
    ''' on it. ParametrizationFromConcreteSection takes sec first, then
    ''' ParametrizationConcreteSection runs with no argument, so it works on whatever the first step
    ''' left on newsec. A Type matching no branch falls off the end and returns Nothing.
    ''' </summary>
    Public Function addConcreteSectiontoNonhelical(ByVal sec As SectionModule.ConcreteSection)
        If sec.Type = BinaryResources.GetInt(15) Then
            Dim newsec As New CircularConcreteSection(sec.Name)
            newsec.ParametrizationFromConcreteSection(sec)
            newsec.ParametrizationConcreteSection()
            Return newsec
        ElseIf sec.Type = 0 Then
            Dim newsec As New ReinforcedConcreteSection3(sec.Name)
            newsec.ParametrizationFromConcreteSection(sec)
            newsec.ParametrizationConcreteSection()
            Return newsec
        ElseIf sec.Type = BinaryResources.GetInt(18) Then
            Dim newsec As New ReinforcedConcreteSection(sec.Name)
            newsec.ParametrizationFromConcreteSection(sec)
            newsec.ParametrizationConcreteSection()
            Return newsec
        ElseIf sec.Type = BinaryResources.GetInt(19) Then
            Dim newsec As New ReinforcedConcreteSection2(sec.Name)
            newsec.ParametrizationFromConcreteSection(sec)
            newsec.ParametrizationConcreteSection()
            Return newsec
        ElseIf sec.Type = BinaryResources.GetInt(20) Then
            Dim newsec As New BeamElement(sec.Name)
            newsec.ParametrizationFromConcreteSection(sec)
            newsec.ParametrizationConcreteSection()
            Return newsec
        ElseIf sec.Type = BinaryResources.GetInt(21) Then
            Dim newsec As New CircularSection(sec.Name)
            newsec.ParametrizationFromConcreteSection(sec)
            newsec.ParametrizationConcreteSection()
            Return newsec
        End If
    End Function

    ''' <summary>
    ''' Writes one element with key as an attribute and the centroid and interior values as child
    ''' elements; numeric and Boolean values are turned into text implicitly. The nested section
    ''' goes through SteelBeamXml.WriteSteelBeamToXML, so WriteEndElement must come last to close
    ''' the element opened at the start around all of it.
    ''' </summary>
    Public Sub WritePositionedSteelBeamXML(ByRef steelBeam As SectionModule.PositionedSteelBeam, ByRef writer As Xml.XmlWriter, ByRef key As String)
        writer.WriteStartElement(TextDecoder.Decode("", 61818))
        writer.WriteAttributeString(TextDecoder.Decode("", 58634), key)
        writer.WriteElementString(TextDecoder.Decode("", 57596), steelBeam.CentroidX)
        writer.WriteElementString(TextDecoder.Decode("", 60138), steelBeam.CentroidY)
        writer.WriteElementString(TextDecoder.Decode("", 60506), steelBeam.IsInterior)
        SteelBeamXml.WriteSteelBeamToXML(steelBeam.SteelSection, writer, TextDecoder.Decode("", 61844), TextDecoder.Decode("", 61742))
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Walks the children of node in any order and sets only the fields whose element names match,
    ''' so missing elements keep the beam's old values and unknown ones are skipped. If a name
    ''' repeats, the last one wins. InnerText is turned back into each field's type implicitly, so
    ''' text that does not fit that type throws.
    ''' </summary>
    Public Sub ReadPositionedSteelBeamXML(ByRef steelBeam As SectionModule.PositionedSteelBeam, ByRef node As System.Xml.XmlNode)
        For Each elem As System.Xml.XmlNode In node.ChildNodes
            Select Case elem.LocalName
                Case TextDecoder.Decode("", 59228)
                    steelBeam.CentroidX = elem.InnerText
                Case TextDecoder.Decode("", 57519)
                    steelBeam.CentroidY = elem.InnerText
                Case TextDecoder.Decode("", 61237)
                    steelBeam.IsInterior = elem.InnerText
                Case TextDecoder.Decode("", 57554)
                    ' The section child's own children are read by
                    ' SteelBeamXml.ReadSteelBeamFromXML into the existing steelBeam.SteelSection.
                    SteelBeamXml.ReadSteelBeamFromXML(steelBeam.SteelSection, elem)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same layout as the beam writer: an opening element with a key attribute, one child per layer
    ''' field, the Bar written by SlabDesign.WriteRebarToXML, then the closing element.
    ''' </summary>
    Public Sub WriteReinforcementLayerXML(ByRef writer As Xml.XmlWriter, ByRef key As String, ByRef layer As SectionModule.ReinforcementLayer)
        writer.WriteStartElement(TextDecoder.Decode("", 62515))
        writer.WriteAttributeString(TextDecoder.Decode("", 60245), key)
        writer.WriteElementString(TextDecoder.Decode("", 62371), layer.ang1)
        writer.WriteElementString(TextDecoder.Decode("", 62112), layer.ang2)
        writer.WriteElementString(TextDecoder.Decode("", 61205), layer.Cover)
        writer.WriteElementString(TextDecoder.Decode("", 59468), layer.ClearCover)
        writer.WriteElementString(TextDecoder.Decode("", 59648), layer.cIsToOuter)
        writer.WriteElementString(TextDecoder.Decode("", 63432), layer.IsCircular)
        writer.WriteElementString(TextDecoder.Decode("", 63612), layer.nBars)
        writer.WriteElementString(TextDecoder.Decode("", 61890), layer.Radius)
        writer.WriteElementString(TextDecoder.Decode("", 63284), layer.X1)
        writer.WriteElementString(TextDecoder.Decode("", 60337), layer.X2)
        writer.WriteElementString(TextDecoder.Decode("", 57784), layer.Y1)
        writer.WriteElementString(TextDecoder.Decode("", 61831), layer.Y2)
        writer.WriteElementString(TextDecoder.Decode("", 57573), layer.Placement)
        SlabDesign.WriteRebarToXML(writer, TextDecoder.Decode("", 61476), layer.Bar, TextDecoder.Decode("", 60659))
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Each Case takes either a plain literal name or a decoded one, so files using either spelling
    ''' load. Because of Option Compare Text, names that differ only in case also match. The short
    ''' names map as written: "c" to Cover, "a" to ClearCover and "b" to Radius.
    ''' </summary>
    Public Sub ReadReinforcementLayerXML(ByRef node As System.Xml.XmlNode, ByRef layer As SectionModule.ReinforcementLayer)
        For Each elem As System.Xml.XmlNode In node.ChildNodes
            Select Case elem.LocalName
                Case "ang1", TextDecoder.Decode("", 62371) : layer.ang1 = elem.InnerText
                Case "ang2", TextDecoder.Decode("", 62112) : layer.ang2 = elem.InnerText
                Case "c", TextDecoder.Decode("", 61205) : layer.Cover = elem.InnerText
                Case "a", TextDecoder.Decode("", 59468) : layer.ClearCover = elem.InnerText
                Case "cIsToOuter", TextDecoder.Decode("", 59648) : layer.cIsToOuter = elem.InnerText
                Case "IsCircular", TextDecoder.Decode("", 63432) : layer.IsCircular = elem.InnerText
                Case "nBars", TextDecoder.Decode("", 63612) : layer.nBars = elem.InnerText
                Case "b", TextDecoder.Decode("", 61890) : layer.Radius = elem.InnerText
                Case "X1", TextDecoder.Decode("", 63284) : layer.X1 = elem.InnerText
                Case "X2", TextDecoder.Decode("", 60337) : layer.X2 = elem.InnerText
                Case "Y1", TextDecoder.Decode("", 57784) : layer.Y1 = elem.InnerText
                Case "Y2", TextDecoder.Decode("", 61831) : layer.Y2 = elem.InnerText
                Case "Placement", TextDecoder.Decode("", 57573) : layer.Placement = elem.InnerText
                ' Bar is not a simple value; SlabDesign.ReadRebarXML fills layer.Bar from the
                ' element's own children.
                Case "Bar", TextDecoder.Decode("", 60659) : SlabDesign.ReadRebarXML(elem, layer.Bar)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Sets the name, type code, D and tP for a pipe, then derives A, the second moments, the
    ''' radii, S and Z from D and t alone. beam is ByRef, and fields not set here keep their earlier
    ''' values. Each Math.Round call needs its GeneralInfo digit setting to be between 0 and 15, or
    ''' it throws.
    ''' </summary>
    Public Sub CalculateSteelbeamPipe(ByRef beam As SteelBeamXml.SteelBeamSection, D As Double, t As Double)
        ' Name and DES get the same text: a decoded prefix, D, a decoded separator, then t, each
        ' number turned into text implicitly.
        beam.Name = TextDecoder.Decode("", 60752) & D & TextDecoder.Decode("", 60936) & t
        beam.DES = TextDecoder.Decode("", 60752) & D & TextDecoder.Decode("", 60936) & t
        ' Uses the same Type code that steelBeamPerimeter treats as a pipe.
        beam.Type = BinaryResources.GetInt(0)

        beam.D = D
        beam.tP = t

        ' Every formula below uses D and the reduced term D minus a constant multiple of tP, so
        ' all results depend only on D and t. A uses the Precision setting, while the moments use
        ' Rounding.
        Dim gg As Double = BinaryResources.GetDouble(231) * (beam.D ^ BinaryResources.GetDouble(11) - (beam.D - BinaryResources.GetDouble(11) * beam.tP) ^ BinaryResources.GetDouble(11))
        beam.A = Math.Round(gg, MOD_3D_Project.GeneralInfo.Precision)
        ' Ixx and Iyy get the same value because one expression is used for both axes.
        gg = (BinaryResources.GetDouble(10) * (beam.D ^ BinaryResources.GetDouble(15) - (beam.D - BinaryResources.GetDouble(11) * beam.tP) ^ BinaryResources.GetDouble(15))) / BinaryResources.GetDouble(244)
        beam.Ixx = Math.Round(gg, MOD_3D_Project.GeneralInfo.Rounding)
        beam.Iyy = Math.Round(gg, MOD_3D_Project.GeneralInfo.Rounding)

        ' Uses the already rounded Ixx and A, so this must come after them, and their rounding
        ' carries into rX and rY. If A is 0, as with t = 0, Ixx / A is NaN, and rX and rY become
        ' NaN.
        gg = Math.Round(Math.Sqrt(beam.Ixx / beam.A), MOD_3D_Project.GeneralInfo.RadiusDecimals)
        beam.rX = gg
        beam.rY = gg

        ' Computes the moment numerator again from D and t instead of using the rounded Ixx, then
        ' divides by a constant times D, so D = 0 gives an infinite or NaN section modulus.
        gg = (BinaryResources.GetDouble(10) * (beam.D ^ BinaryResources.GetDouble(15) - (beam.D - BinaryResources.GetDouble(11) * beam.tP) ^ BinaryResources.GetDouble(15))) / (BinaryResources.GetDouble(135) * beam.D)
        beam.Sxx = Math.Round(gg, MOD_3D_Project.GeneralInfo.Rounding)
        beam.Syy = Math.Round(gg, MOD_3D_Project.GeneralInfo.Rounding)

        ' Uses a different power of D and the reduced term than the moments, and rounds to
        ' RadiusDecimals rather than Rounding.
        gg = ((beam.D ^ BinaryResources.GetDouble(43) - (beam.D - BinaryResources.GetDouble(11) * beam.tP) ^ BinaryResources.GetDouble(43))) / BinaryResources.GetDouble(92)
        beam.Zxx = Math.Round(gg, MOD_3D_Project.GeneralInfo.RadiusDecimals)
        beam.Zyy = Math.Round(gg, MOD_3D_Project.GeneralInfo.RadiusDecimals)
    End Sub

End Module
