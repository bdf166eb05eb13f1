' Models a lining section made of steel beams repeated at spacing Srib, with an optional timber
' lagging detail, and turns it into equivalent properties for the project. SetInitialProperties
' fills defaults from the global CountryLookup.Project3D settings. After Srib or the beam changes,
' calculateStyp and then CalculatePropertieS must run to refresh Styp and the equivalent values;
' the constructors and ReadFromXML do this. Beam values are divided by Srib times the project Span
' and scaled by powers of Span. WriteToXML and ReadFromXML share one element layout, ModifyUnits
' rescales every length, and the draw methods render the section and a single beam.
Imports System.Drawing.Drawing2D
Imports SectionModule
Imports SteelBeamHelpers
Imports SteelBeamXml

Friend Class TimberLaggingSection
    Inherits HelixPile.LiningSection

    Public Styp As Double
    ''' <summary>
    ''' Index into the project's material arrays; the property methods clamp it to the array's upper
    ''' bound and turn -1 into 0 before using it.
    ''' </summary>
    Public timberribid As Integer
    Public SteelBeam As PositionedSteelBeam  'Steelbeam Properties
    Public Srib As Double
    ''' <summary>
    ''' Serialized as LagPosition; this file only stores and copies the value.
    ''' </summary>
    Public LagPosition As Integer = 3
    Public UnbracedLengthType As Integer = 0
    Public Const KindNone As Integer = 0
    Public Const KindSingle As Integer = 1
    ''' <summary>
    ''' SpanLengthX, SpanLengthY and SpanLengthB are written as Lux, Luy and Lub and scaled as
    ''' lengths by ModifyUnits.
    ''' </summary>
    Public SpanLengthX As Double = 85
    Public SpanLengthY As Double = 4

    Public HasLagging As Boolean = 0
    Public LiningDetail As New LaggingDesign.TimberLagging("", 85, 0)
    Public SpanLengthB As Double = 92

    ''' <summary>
    ''' Needs CountryLookup.Project3D to be loaded, because SetInitialProperties reads its
    ''' GeneralInfo and material arrays.
    ''' </summary>
    Friend Sub New(ByVal sectionName As String)
        type = 18
        Me.name = sectionName
        SetInitialProperties()
    End Sub
    Friend Sub New()
        type = 18
        Me.name = name
        SetInitialProperties()
    End Sub
    Public Overloads Sub SetInitialProperties()
        ' Unit systems 3 and above take the lagging thickness and Srib from GeneralInfo.Scale;
        ' lower systems use the fixed values 325 and 4.
        If CountryLookup.Project3D.GeneralInfo.UnitSystem >= 3 Then
            HasLagging = False
            GetSteelBeamFromDataBaseNew("HEA240 GRADE 43", Me.SteelBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, False)
            SteelBeam.SteelSection.Type = 0
            SteelBeam.CentroidX = 60
            SteelBeam.SteelSection.Rotation = 180

            Me.LiningDetail.Thickness = Math.Round(CountryLookup.Project3D.GeneralInfo.Scale / 92, 2)
            Me.LiningDetail.Name = Me.LiningDetail.Thickness & CountryLookup.Project3D.GeneralInfo.Panel & "/92"
            Srib = CountryLookup.Project3D.GeneralInfo.Scale
            Me.SpanLengthB = 239
        Else
            GetSteelBeamFromDataBaseNew("HEA240 GRADE 43", Me.SteelBeam.SteelSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, False)
            SteelBeam.SteelSection.Type = 0
            SteelBeam.CentroidX = 2
            SteelBeam.SteelSection.Rotation = 180
            Srib = 325
            Me.LiningDetail.Thickness = 4
            Me.LiningDetail.Name = "15"
            Me.SpanLengthB = 92
        End If
        ' This value is replaced straight away by calculateStyp, which sets Styp to 0.45 times
        ' Srib.
        Styp = Srib
        Me.LiningDetail.SetProperties(CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D.StructuralMaterials(0))
        Me.calculateStyp()
        Me.CalculatePropertieS()
    End Sub
    Public Sub calculateStyp()
        ' For example, Srib = 325 gives Styp = 146.25.
        Styp = 0.45 * Srib
    End Sub
    Public Function calculateSdesign()
        Return Srib
    End Function
    Public Overrides Function copyme() As Object
        ' The constructor runs SetInitialProperties first, so span lengths, LagPosition and
        ' UnbracedLengthType on the copy keep those defaults.
        Dim copy = New TimberLaggingSection() With {.name = Me.name, .Styp = Styp}
        copy.SteelBeam = copyPositionedSteelBeam(Me.SteelBeam)
        copy.Srib = Srib
        copy.timberribid = timberribid
        copy.HasLagging = Me.HasLagging
        copy.LiningDetail = Me.LiningDetail.Clone
        Return copy
    End Function
    Overrides Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("Lining_Type")
        v.WriteAttributeString("ID", ID)

        v.WriteElementString("name", Me.name)
        v.WriteElementString("Styp", Styp)
        v.WriteElementString("UnbracedLengthType", Me.UnbracedLengthType)
        v.WriteElementString("Lux", Me.SpanLengthX)
        v.WriteElementString("Luy", Me.SpanLengthY)

        v.WriteElementString("Lub", Me.SpanLengthB)

        v.WriteElementString("LagPosition", Me.LagPosition)
        v.WriteElementString("ribid", Me.timberribid)

        v.WriteElementString("Srib", Me.Srib)

        WritePositionedSteelBeamToXML(Me.SteelBeam, v, 0)

        v.WriteElementString("HasLagging", Me.HasLagging)
        ' The lining detail goes in its own "ch.a" element, which ReadFromXML passes back to
        ' LiningDetail.ReadXML.
        If Not Me.LiningDetail Is Nothing Then LiningDetail.WriteToXML(v, "ch.a", "ID")
        v.WriteEndElement()
    End Sub
    Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
        For Each x As System.Xml.XmlNode In xl
            Select Case x.LocalName
                Case "name" : Me.name = x.InnerText
                ' Any Styp read here is overwritten by calculateStyp after the loop.
                Case "Styp" : Me.Styp = x.InnerText
                Case "UnbracedLengthType" : Me.UnbracedLengthType = x.InnerText
                Case "Lux" : Me.SpanLengthX = x.InnerText
                Case "Luy" : Me.SpanLengthY = x.InnerText
                Case "Lub" : Me.SpanLengthB = x.InnerText
                Case "LagPosition" : Me.LagPosition = x.InnerText

                Case "ribid" : Me.timberribid = x.InnerText

                Case "Srib" : Me.Srib = x.InnerText
                ' The beam is filled through the ByRef parameter and then stored in SteelBeam.
                Case "PositionedSteelBeam" : Dim beam As PositionedSteelBeam = Nothing : ReadPositionedSteelBeamToXML(beam, x) : Me.SteelBeam = beam
                Case "HasLagging" : Me.HasLagging = x.InnerText
                Case "ch.a" : Me.LiningDetail.ReadXML(x.ChildNodes)
            End Select
        Next
        ' Derived values are rebuilt from the loaded Srib and beam rather than read from the file.
        Me.calculateStyp()
        Me.CalculatePropertieS()
    End Sub
    ''' <summary>
    ''' Writes the centroid, the IsInterior value under the tag "rotation" and the nested steel
    ''' section. ReadPositionedSteelBeamToXML reads the same tags back.
    ''' </summary>
    Sub WritePositionedSteelBeamToXML(ByRef beam As PositionedSteelBeam, ByRef writer As System.Xml.XmlWriter, ByRef id As String)
        writer.WriteStartElement("PositionedSteelBeam")
        writer.WriteAttributeString("ID", id)
        writer.WriteElementString("x", beam.CentroidX)
        writer.WriteElementString("y", beam.CentroidY)
        writer.WriteElementString("rotation", beam.IsInterior)
        WriteSteelBeamToXML(beam.SteelSection, writer, "SteelBeam", "ID")
        writer.WriteEndElement()
    End Sub
    Sub ReadPositionedSteelBeamToXML(ByRef beam As PositionedSteelBeam, ByRef node As System.Xml.XmlNode)
        For Each child As System.Xml.XmlNode In node.ChildNodes
            Select Case child.LocalName
                Case "x" : beam.CentroidX = child.InnerText
                Case "y" : beam.CentroidY = child.InnerText
                Case "rotation" : beam.IsInterior = child.InnerText
                Case "SteelBeam" : ReadSteelBeamFromXML(beam.SteelSection, child)
            End Select
        Next
    End Sub

    Friend Overrides Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)
        ' Styp and Srib scale with U.D, the same factor as the beam centroids. The span lengths
        ' scale with U.L.
        Styp *= U.D
        SpanLengthB *= U.L
        Me.SpanLengthX *= U.L
        Me.SpanLengthY *= U.L
        ModifyUnits_SteelPositioned(SteelBeam, U, DoRound)
        Me.Srib *= U.D
        LiningDetail.ModifyUnits(U, DoRound)
        ' After every value is rescaled, the equivalent properties are rebuilt using the new
        ' project info and the project's Steel array as the material source.
        Me.CalculatePropertiesConv(U, infoNew, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.Steel)
    End Sub
    Overloads Sub ModifyUnits_SteelPositioned(ByRef beam As PositionedSteelBeam, ByRef units As UnitConversions.UnitConversion, ByRef doRound As Boolean)
        beam.CentroidX *= units.D
        beam.CentroidY *= units.D

        If doRound Then
            ' Rounds to units.i decimal places, but only when doRound is set.
            beam.CentroidX = Math.Round(beam.CentroidX, units.i)
            beam.CentroidY = Math.Round(beam.CentroidY, units.i)
        End If
        ModifyUnits_SteelBeam(beam.SteelSection, units, doRound)
    End Sub
    Public Sub SetEeq(ByRef nf As ProjectInfoHelper.ProjectInfo2, ByRef materials() As MaterialRoutines.Material, ByRef U As UnitConversions.UnitConversion)
        ' Clamps the index so an index past the end of the array falls back to the last material.
        timberribid = Math.Min(materials.GetUpperBound(0), timberribid)
        ElasticModulusEq = materials(timberribid).ElasticModulus
        ' With unit system 0, or when Finish equals Revision, the modulus is scaled by 0.003 /
        ' Span^2. Otherwise it is recomputed from the material modulus times U.E and Width.
        If nf.UnitSystem = 0 Or nf.Finish = nf.Revision Then
            ElasticModulusEq *= 0.003 / nf.Span ^ 2
        Else
            ElasticModulusEq = materials(timberribid).ElasticModulus * U.E * nf.Width
        End If
    End Sub
    Public Sub CalculatePropertiesConv(ByRef units As UnitConversions.UnitConversion, ByRef NF As ProjectInfoHelper.ProjectInfo2, ByRef Sa() As MaterialRoutines.Material, ByRef Sb() As MaterialRoutines.Material)
        Me.SetEeq(NF, Sb, units)
        ' CalculateAConv gives area per unit width. Multiplying by Span^2 gives the scaled
        ' equivalent area.
        AreaEq = CalculateAConv(NF, Sb) * (NF.Span ^ 2)
        InertiaEq = CalculateIConv(NF, Sb) * (NF.Span ^ 4)
        HeightEq = CalculateH() * NF.Span
    End Sub
    Overrides Sub CalculatePropertieS()
        timberribid = Math.Min(CountryLookup.Project3D.Steel.GetUpperBound(0), timberribid)
        ' Takes the modulus from the Steel array at the clamped index, multiplies it by Spacing
        ' and divides by Span squared.
        ElasticModulusEq = CountryLookup.Project3D.Steel(timberribid).ElasticModulus * CountryLookup.Project3D.GeneralInfo.Spacing / (CountryLookup.Project3D.GeneralInfo.Span ^ 2)

        ' For example, with A = 6500, Srib = 325 and Span = 1, AreaEq = 6500 / 325 = 20.
        AreaEq = CalculateA(CountryLookup.Project3D.Steel) * (CountryLookup.Project3D.GeneralInfo.Span ^ 2)
        InertiaEq = CalculateI(CountryLookup.Project3D.Steel, CountryLookup.Project3D.Concrete) * (CountryLookup.Project3D.GeneralInfo.Span ^ 4)
        HeightEq = CalculateH() * CountryLookup.Project3D.GeneralInfo.Span
        ' CalculateW is area per width times unit weight, so this is a weight term scaled by
        ' Span^2.
        SectionModulusEq = CalculateW(CountryLookup.Project3D.Steel) * (CountryLookup.Project3D.GeneralInfo.Span ^ 2)
    End Sub
    Public Function CalculateH()
        Return Me.SteelBeam.SteelSection.D
    End Function
    Public Function CalculateAConv(ByRef ni As ProjectInfoHelper.ProjectInfo2, ByRef materials As MaterialRoutines.Material()) As Object
        If Me.timberribid = -1 Then Me.timberribid = 0
        ' The divisor uses the project's GeneralInfo.Span; ni and materials are not read here.
        Return Me.SteelBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)
    End Function
    Function CalculateA(ByRef materials As MaterialRoutines.Material()) As Object
        If Me.timberribid = -1 Then Me.timberribid = 0
        Return Me.SteelBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span)
    End Function
    Function CalculateW(ByRef materials As MaterialRoutines.Material()) As Object
        Dim r As Double
        If Me.HasLagging Then r += 0
        If Me.timberribid = -1 Then Me.timberribid = 0
        ' The material's unit weight is taken at timberribid after the -1 to 0 adjustment above.
        r += Me.SteelBeam.SteelSection.A / (Srib * CountryLookup.Project3D.GeneralInfo.Span) * materials(timberribid).UnitWeight
        Return r
    End Function
    Public Function CalculateIConv(ByRef ni As ProjectInfoHelper.ProjectInfo2, ByRef materials As MaterialRoutines.Material()) As Object
        Dim r As Double
        ' Uses ni.Span, unlike CalculateAConv, which reads the project Span.
        r += Me.SteelBeam.SteelSection.Ixx / (Srib * ni.Span)
        Return r
    End Function
    Function CalculateI(ByRef materials As MaterialRoutines.Material(), ByRef cl As MaterialRoutines.Material()) As Object
        Dim r As Double
        r += Me.SteelBeam.SteelSection.Ixx / (Srib * CountryLookup.Project3D.GeneralInfo.Span)
        Return r
    End Function
    Friend Overrides Function getconcreteSection() As SectionModule.ConcreteSection
        Return Nothing
    End Function
    Friend Overrides Function getSteelSection() As SteelBeamXml.SteelBeamSection
        Return Nothing
    End Function
    Overrides Sub draw2DSection(ByRef illustration As PictureBox, ByRef target As System.Drawing.Graphics)
        ' Refreshes Styp from Srib first, because the scale and the guide lines depend on it.
        calculateStyp()
        Dim p As New Pen(Brushes.Black, 2.6)

        sectionGraphics.define(illustration, illustration.BackColor, False, 0)
        sectionGraphics.clearBackGround()
        ' getScale fits the beam width into the picture width and Styp into the picture height.
        Dim s As Double = Me.getScale(illustration)
        Dim v1 As Double
        Dim v2 As Double
        Dim v3 As Double

        Dim hh As New HatchBrush(HatchStyle.Shingle, System.Drawing.Color.Black, sectionGraphics._backColor)

        sectionGraphics.drawFillRectangular(p, hh, 3 / s, Styp, s, s, _
                                             Me.SteelBeam.CentroidY - Me.SteelBeam.SteelSection.D / 2 - 3 / s / 2, 0, False)

        Dim p2 As New Pen(Brushes.Black)
        p2.DashStyle = DashStyle.Dot
        p2.Width = 2

        ' Two dotted guide lines at plus and minus Styp/2, each reaching 22 picture widths,
        ' converted by s, on both sides.
        sectionGraphics.drawline(p2, -sectionGraphics.width * 22 / s, sectionGraphics.width * 22 / s, -Styp / 2, -Styp / 2, s, s)
        sectionGraphics.drawline(p2, -sectionGraphics.width * 22 / s, sectionGraphics.width * 22 / s, Styp / 2, Styp / 2, s, s)

        v1 = Me.SteelBeam.SteelSection.D
        v2 = v1 / 2
        v3 = v1
        If HasLagging Then
            ' Because v3 equals v1, both branches give v2 = D/2. For example, D = 230 gives 115.
            v2 = Math.Max(v1 / 2, v3 - v1 / 2)

        End If
        ' The beam is drawn three times, with Srib, 8 and -Srib as the last argument.
        sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, s, s, 8, Srib)
        sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, s, s, 8, 8)
        sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, s, s, 8, -Srib)

        ' The dimension label is Srib followed by GeneralInfo.Finish.
        sectionGraphics.drawVertDim(v2, -Srib, v2, 0, Srib & CountryLookup.Project3D.GeneralInfo.Finish, 85 / s, s)
        sectionGraphics.RenderInPicture(target)


    End Sub
    Public Overrides Sub draw2DSectionRib(ByRef illustration As System.Windows.Forms.PictureBox, ByRef target As System.Drawing.Graphics)

        Dim p As New Pen(Brushes.Black, 2.6)

        sectionGraphics.define(illustration, illustration.BackColor, False, 0)
        sectionGraphics.clearBackGround()


        ' Scales by section depth alone. For example, a 300 by 200 picture with D = 230 gives
        ' min(202.2, 134.8) = 134.8.
        Dim s1 As Double = Math.Min(155 * illustration.Width / Me.SteelBeam.SteelSection.D, 155 * illustration.Height / Me.SteelBeam.SteelSection.D)

        sectionGraphics.drawSteelBeam(Me.SteelBeam, Brushes.Red, Pens.Black, s1, s1, 8, 8)

        sectionGraphics.RenderInPicture(target)
    End Sub
    Function getScale(ByRef picture As PictureBox)
        ' Takes the smaller of the width fit and the height fit. For example, Width 300, D 230, bf
        ' 240, Height 200 and Styp 146.25 give min(27.5, 212.0) = 27.5.
        Return CSng(Math.Min(22 * picture.Width / Math.Max(Me.SteelBeam.SteelSection.D, Me.SteelBeam.SteelSection.bf), 155 * picture.Height / Styp))
    End Function
End Class
