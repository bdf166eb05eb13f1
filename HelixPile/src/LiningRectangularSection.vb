' Models a solid rectangular lining section whose thickness is Depth and whose other side, Styp,
' is taken from the project scale. Constructors and ReadFromXML call calculateStyp and then
' CalculatePropertieS. The equivalent properties are scaled by project Span and use the steel
' entry chosen by SteelIndex. getSteelSection builds a rectangular steel section record from the
' same values. XML writing and reading and a 2D drawing on a PictureBox complete the type.
Imports System.Drawing.Drawing2D

Friend Class LiningRectangularSection
    Inherits HelixPile.LiningSection
    ' SteelBeamSection.Type of a solid rectangle, numbered after the codes the section readers use (0 I, 1 pipe, 2 box, 3 round bar, 4 SHS, 5 RHS)
    Private Enum eShape
        Rectangular = 6
    End Enum

    ''' <summary>
    ''' Index into CountryLookup.Project3D.Steel, read for E, g and Ft(0). The constructors compute
    ''' properties while it is still 0, so entry 0 must exist.
    ''' </summary>
    Public SteelIndex As Integer
    ''' <summary>
    ''' Section thickness, stored in XML as "tp" and used as the rectangle's D side.
    ''' </summary>
    Public Depth As Double
    ''' <summary>
    ''' Second side of the rectangle. calculateStyp overwrites it with GeneralInfo.Scale.
    ''' </summary>
    Public Styp As Double

    ''' <summary>Kinds of lining section (LiningSection.type)</summary>
    Private Enum eLiningSectionType
        Rectangular = 0
    End Enum
    ''' <summary>
    ''' The default thickness depends on the unit system: 2 for International and 6 otherwise.
    ''' </summary>
    Friend Sub New(sectionName As String)
        type = eLiningSectionType.Rectangular
        name = sectionName
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = eUnitSystem.International Then
            Depth = 2
        Else
            Depth = 6
        End If
        calculateStyp()

        CalculatePropertieS()
    End Sub
    ''' <summary>
    ''' The default name and thickness are chosen by unit system: "Busbar" and 6 for US, "Sbarre"
    ''' and 2 otherwise.
    ''' </summary>
    Friend Sub New()
        type = eLiningSectionType.Rectangular
        name = name
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = eUnitSystem.US Then
            name = "Busbar"
            Depth = 6
        Else
            name = "Sbarre"
            Depth = 2
        End If
        calculateStyp()

        CalculatePropertieS()
    End Sub

    Sub calculateStyp()
        Styp = CountryLookup.Project3D.GeneralInfo.Scale
    End Sub

    ''' <summary>
    ''' Only name, SteelIndex, Depth and Styp are copied. The copy's equivalent properties remain
    ''' those its own constructor computed.
    ''' </summary>
    Public Overrides Function copyme() As Object
        Dim obj As New LiningRectangularSection
        obj.name = name
        obj.SteelIndex = SteelIndex
        obj.Depth = Depth
        obj.Styp = Styp
        Return obj
    End Function
    ''' <summary>
    ''' Both lengths use the same factor, and the properties are then recomputed. For example, U.D =
    ''' 10 turns Depth 2 into 20.
    ''' </summary>
    Friend Overrides Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)
        Depth *= U.D
        Styp *= U.D
        CalculatePropertieS()
    End Sub
    Public Overrides Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("LiningElement")
        v.WriteAttributeString("ID", ID)
        v.WriteElementString("Name", name)
        v.WriteElementString("Material", SteelIndex)
        v.WriteElementString("tp", Depth)
        v.WriteElementString("Styp", Styp)
        v.WriteEndElement()
    End Sub
    'lettura file
    Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
        For Each Element As System.Xml.XmlNode In xl
            Select Case Element.LocalName
                Case "Name" : name = Element.InnerText
                Case "Material" : SteelIndex = Element.InnerText
                Case "tp" : Depth = Element.InnerText
                Case "Styp" : Styp = Element.InnerText
            End Select
        Next
        calculateStyp()
        CalculatePropertieS()
    End Sub
    Public Overrides Sub CalculatePropertieS()
        ' When the system is International or Finish equals Revision, E is divided by Span
        ' squared; otherwise it is multiplied by Width.
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = eUnitSystem.International Or CountryLookup.Project3D.GeneralInfo.Finish = CountryLookup.Project3D.GeneralInfo.Revision Then
            ElasticModulusEq = CountryLookup.Project3D.Steel(SteelIndex).E / System.Math.Pow(CountryLookup.Project3D.GeneralInfo.Span, 2)
        Else
            ElasticModulusEq = CountryLookup.Project3D.Steel(SteelIndex).E * CountryLookup.Project3D.GeneralInfo.Width
        End If
        ' With Depth 2 and Span 3, AreaEq is 6, InertiaEq is (8/12)·27 = 18, HeightEq is 6 and
        ' SectionModulusEq is 6·g.
        AreaEq = CalculateA() * CountryLookup.Project3D.GeneralInfo.Span
        InertiaEq = CalculateI() * System.Math.Pow(CountryLookup.Project3D.GeneralInfo.Span, 3)
        HeightEq = CalculateH() * CountryLookup.Project3D.GeneralInfo.Span
        SectionModulusEq = CalculateW() * CountryLookup.Project3D.GeneralInfo.Span

    End Sub
    Public Function CalculateH()
        Return Depth
    End Function
    Public Function CalculateA()
        Return Depth
    End Function
    Public Function CalculateW()
        Return Depth * CountryLookup.Project3D.Steel(SteelIndex).g
    End Function
    Public Function CalculateI()
        Return Depth ^ 3 / 12
    End Function
    ''' <summary>
    ''' The rectangle has width bf set to the project scale and depth D set to Depth. The y-axis
    ''' values reuse the x-axis helpers with their arguments swapped.
    ''' </summary>
    Friend Overrides Function getSteelSection() As SteelBeamXml.SteelBeamSection
        Dim out As New SteelBeamXml.SteelBeamSection
        out.Type = eShape.Rectangular
        out.D = Depth
        out.bf = CountryLookup.Project3D.GeneralInfo.Scale
        out.A = out.D * out.bf
        out.Sxx = SteelBeamXml.RectSxx(out.bf, out.D)
        out.Syy = SteelBeamXml.RectSxx(out.D, out.bf)
        out.E = CountryLookup.Project3D.Steel(SteelIndex).E
        out.Fy = CountryLookup.Project3D.Steel(SteelIndex).Ft(0)
        out.Ixx = SteelBeamXml.RectIxx(out.bf, out.D)
        out.Iyy = SteelBeamXml.RectIxx(out.D, out.bf)
        out.J = Math.Sqrt(out.Ixx ^ 2 + out.Iyy ^ 2)
        ' Each radius of gyration is the square root of the axis inertia divided by the area.
        out.rX = System.Math.Sqrt(out.Ixx / out.A)
        out.rY = System.Math.Sqrt(out.Iyy / out.A)
        out.Zxx = SteelBeamXml.RectZxx(out.bf, out.D)
        out.Zyy = SteelBeamXml.RectZxx(out.D, out.bf)

        Return out
    End Function
    Public Overrides Sub draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Graphics)
        ' Styp is refreshed first so the drawing follows the current scale.
        calculateStyp()
        Dim pen1 As New Pen(Brushes.Black, 1)
        With sectionGraphics
            .define(illustration, illustration.BackColor)
            .clearBackGround()
            Dim Scale As Double = getScale(illustration)
            Dim hs As New HatchBrush(System.Drawing.Drawing2D.HatchStyle.Percent25, Color.Black, ._backColor)
            ' A thin hatched strip, 0.3/Scale wide, sits against the left edge of the grey section
            ' body.
            .drawFillRectangular(pen1, hs, 0.3 / Scale, Styp, Scale, Scale, -Depth / 2 - 0.3 / Scale / 2, 0)
            .drawFillRectangular(pen1, Brushes.DarkGray, Depth, Styp, Scale, Scale, 0, 0)
            Dim text = Math.Round(Depth, CountryLookup.Project3D.GeneralInfo.Alignment) & CountryLookup.Project3D.GeneralInfo.Finish
            ' The dimension runs along the top edge at y = -Styp/2, labelled with Depth rounded to
            ' Alignment digits followed by Finish.
            .drawHorDim(-Depth / 2, -Styp / 2, Depth / 2, -Styp / 2, text, 10 / Scale, Scale)
            Dim pen2 As New Pen(Brushes.Black) With {.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot, .Width = 0.3}
            .drawline(pen2, -.width * 20 / Scale, .width * 20 / Scale, -Styp / 2, -Styp / 2, Scale, Scale)
            .drawline(pen2, -.width * 20 / Scale, .width * 20 / Scale, Styp / 2, Styp / 2, Scale, Scale)

            .RenderInPicture(graphics)
        End With
    End Sub
    Function getScale(ByRef illustration As PictureBox)
        ' The smaller of the two fits is used, so the width-based and height-based limits both
        ' hold.
        Return CSng(Math.Min(20 * illustration.Width / Depth, 150 * illustration.Height / Styp))
    End Function
End Class
