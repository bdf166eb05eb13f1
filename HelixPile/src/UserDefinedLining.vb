' Models a lining section whose stiffness is given directly as user-entered equivalent values:
' elastic modulus, area, second moment and height. The constructor fills defaults by the project
' unit system, ModifyUnits rescales the values, and WriteToXML and ReadFromXML store and restore
' them. The derived styp comes from HeightEq and the project scale in
' CountryLookup.Project3D.GeneralInfo. draw2DSection recomputes styp before calling getScale,
' because getScale divides by it.
Option Compare Text
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting


Public Class UserDefinedLining
    Inherits LiningSection

    ''' <summary>
    ''' Derived size of the drawn section, set by calculateStyp. getScale and the axis lines in
    ''' draw2DSection use it as the vertical extent.
    ''' </summary>
    Public styp As Double
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Picks one of two default sets depending on whether the project unit system equals a stored
    ''' resource value, so a new section starts in the project's units.
    ''' </summary>
    Public Sub New(ByRef name As String)
        Me.name = name
        type = BinaryResources.GetInt(3)
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = BinaryResources.GetInt(3) Then
            ElasticModulusEq = BinaryResources.GetDouble(2787)
            AreaEq = BinaryResources.GetDouble(5)
            InertiaEq = BinaryResources.GetDouble(3080)
            HeightEq = BinaryResources.GetDouble(5)
        Else
            ElasticModulusEq = BinaryResources.GetDouble(3081)
            AreaEq = BinaryResources.GetDouble(9)
            InertiaEq = BinaryResources.GetDouble(241)
            HeightEq = BinaryResources.GetDouble(9)
        End If
    End Sub

    ''' <summary>
    ''' Multiplies each value in place by its conversion factor, so calling it twice compounds the
    ''' conversion. DoRound and infoNew are not used here.
    ''' </summary>
    Friend Overrides Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)
        ElasticModulusEq *= U.E
        AreaEq *= U.CrossSectionArea
        InertiaEq *= U.SecondMoment
        HeightEq *= U.Dx
        styp *= U.D
    End Sub

    ''' <summary>
    ''' Writes one element with ID as an attribute and five child elements. Doubles become strings
    ''' through implicit conversion, which uses the current culture.
    ''' </summary>
    Public Overrides Sub WriteToXML(ByRef v As Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement(TextDecoder.Decode("", 57921))
        v.WriteAttributeString(TextDecoder.Decode("", 59429), ID)

        v.WriteElementString(TextDecoder.Decode("", 62751), name)
        v.WriteElementString(TextDecoder.Decode("", 62174), ElasticModulusEq)
        v.WriteElementString(TextDecoder.Decode("", 57608), InertiaEq)
        v.WriteElementString(TextDecoder.Decode("", 57397), AreaEq)
        v.WriteElementString(TextDecoder.Decode("", 59766), HeightEq)

        v.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Child names are compared as text because of Option Compare Text, so case is ignored. Unknown
    ''' names are skipped, and absent ones keep their current values. styp is recomputed last so it
    ''' matches the loaded height.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
        For Each xl1 As Xml.XmlNode In xl
            Select Case xl1.LocalName
                Case TextDecoder.Decode("", 62106)
                    name = xl1.InnerText
                Case TextDecoder.Decode("", 59484)
                    ElasticModulusEq = xl1.InnerText
                Case TextDecoder.Decode("", 61623)
                    InertiaEq = xl1.InnerText
                Case TextDecoder.Decode("", 58783)
                    AreaEq = xl1.InnerText
                Case TextDecoder.Decode("", 62258)
                    HeightEq = xl1.InnerText
            End Select
        Next
        calculateStyp()
    End Sub


    Public Overrides Function copyme() As Object
        ' Passing name through the constructor also resets type and the defaults, which the With
        ' block then overwrites. styp is left for calculateStyp, which draw2DSection calls.
        Return New UserDefinedLining(name) With {.ElasticModulusEq = ElasticModulusEq, .InertiaEq = InertiaEq, .HeightEq = HeightEq, .AreaEq = AreaEq}
    End Function

    Public Sub calculateStyp()
        ' Scales linearly: doubling HeightEq or the project Scale doubles styp.
        styp = BinaryResources.GetDouble(93) * HeightEq * CountryLookup.Project3D.GeneralInfo.Scale
    End Sub

    Public Overrides Sub draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Drawing.Graphics)
        ' Must run before getScale, which divides by styp.
        calculateStyp()
        Dim outp As New Pen(Brushes.Black, BinaryResources.GetFloat(26))
        ' Set a background color for the PictureBox
        sectionGraphics.define(illustration, illustration.BackColor, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1))
        sectionGraphics.clearBackGround()

        Dim scale As Double = getScale(illustration)

        Dim additionalBrush As New HatchBrush(CType(BinaryResources.GetInt(259), HatchStyle), Color.Black, sectionGraphics._backColor)
        ' Draws the hatched strip first, then the green body over it.
        sectionGraphics.drawFillRectangular(outp, additionalBrush, BinaryResources.GetDouble(195) / scale, styp, scale, scale, -HeightEq * CountryLookup.Project3D.GeneralInfo.Scale / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(195) / scale / BinaryResources.GetDouble(11), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0)
        sectionGraphics.drawFillRectangular(outp, Brushes.Green, HeightEq * CountryLookup.Project3D.GeneralInfo.Scale, styp, scale, scale, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0)

        ' Label is the scaled height rounded to Alignment decimals, followed by the Finish text.
        Dim text As String = Math.Round(HeightEq * CountryLookup.Project3D.GeneralInfo.Scale, CountryLookup.Project3D.GeneralInfo.Alignment) & CountryLookup.Project3D.GeneralInfo.Finish
        sectionGraphics.drawHorDim(-HeightEq * CountryLookup.Project3D.GeneralInfo.Scale / BinaryResources.GetDouble(11), -styp / BinaryResources.GetDouble(11), HeightEq * CountryLookup.Project3D.GeneralInfo.Scale / BinaryResources.GetDouble(11), -styp / BinaryResources.GetDouble(11), text, BinaryResources.GetDouble(1687) / scale, scale)

        Dim axisspen As New Pen(Brushes.Black)
        axisspen.DashStyle = CType(BinaryResources.GetInt(2), DashStyle)
        axisspen.Width = BinaryResources.GetFloat(2)
        ' Two dashed horizontal axes at -styp and +styp over the same constant, mirrored about
        ' zero.
        sectionGraphics.drawline(axisspen, -sectionGraphics.width * BinaryResources.GetDouble(22) / scale, sectionGraphics.width * BinaryResources.GetDouble(22) / scale, -styp / BinaryResources.GetDouble(11), -styp / BinaryResources.GetDouble(11), scale, scale)
        sectionGraphics.drawline(axisspen, -sectionGraphics.width * BinaryResources.GetDouble(22) / scale, sectionGraphics.width * BinaryResources.GetDouble(22) / scale, styp / BinaryResources.GetDouble(11), styp / BinaryResources.GetDouble(11), scale, scale)

        ' Nothing reaches the target Graphics until this call.
        sectionGraphics.RenderInPicture(graphics)
    End Sub

    Public Function getScale(ByRef illustrationobject As PictureBox)
        ' Takes the smaller of the width fit and the height fit, so the section fits both ways.
        ' For example, fits of 3 and 2 give 2. With Double division, a zero HeightEq or styp gives
        ' Infinity, and Min then picks the other fit.
        Return CSng(Min(BinaryResources.GetDouble(22) * illustrationobject.Width / (HeightEq * CountryLookup.Project3D.GeneralInfo.Scale), BinaryResources.GetDouble(155) * illustrationobject.Height / styp))
    End Function
End Class
