Partial Module CodeTables
    ''' <summary>
    ''' HelixPlate holds one helix plate's geometry and resistance values. The constructor sets
    ''' defaults, ModifyUnits converts the values with optional rounding, and three forms write or
    ''' read the data: a delimited text line, a parser for that text, and an XML element. Both text
    ''' forms change at Version 214. Shape holds one of the four Shape constants.
    ''' </summary>
    Public Class HelixPlate
        Public Spacing As Double
        Public HelixDiameter As Double
        Public HelixThickness As Double
        Public ShaftResistance As Double
        Public QsAll As Double
        Public AhelixEffective As Double
        Public Pitch As Double
        Public IsConcrete As Boolean
        Public Shape As Int32
        Public Const ShapeRectangular As Int32 = 0
        Public Const ShapeCircular As Int32 = 1
        Public Const ShapeSquare As Int32 = 2
        Public Const ShapeComposite As Int32 = 3
        Public Height As Double
        Public Width As Double
        Public Bext As Double
        ''' <summary>
        ''' HelixDiameter is set before Spacing because the default Spacing is 18 * in2ft times the
        ''' diameter. Pitch uses in2ft and ShaftResistance uses ksi2Mpa. Height, Width and Bext stay
        ''' zero.
        ''' </summary>
        Public Sub New()
            HelixDiameter = BinaryResources.GetDouble(93)
            Spacing = 18 * in2ft * HelixDiameter
            HelixThickness = BinaryResources.GetDouble(17)
            ShaftResistance = 100 * ksi2Mpa * 1.33
            QsAll = 2000
            AhelixEffective = 9
            Pitch = 18 * in2ft
            Shape = ShapeRectangular
        End Sub
        Public Function IsRectangular() As Boolean
            If Shape = ShapeRectangular Then
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Values scale by different factors: Spacing by U.L, the diameter, thickness and pitch by
        ''' U.Dx, and the area by U.L squared. The two resistances scale by U.PoissonRatio and the
        ''' three outline sizes by U.D. AhelixEffective is rounded to three times U.h digits.
        ''' Calling twice converts twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Spacing *= U.L
            HelixDiameter *= U.Dx
            HelixThickness *= U.Dx
            Pitch *= U.Dx
            AhelixEffective *= U.L ^ 2
            ShaftResistance *= U.PoissonRatio
            QsAll *= U.PoissonRatio
            Height *= U.D
            Width *= U.D
            Bext *= U.D
            If DoRound Then
                Spacing = Math.Round(Spacing, U.h)
                HelixDiameter = Math.Round(HelixDiameter, U.j)
                HelixThickness = Math.Round(HelixThickness, U.j)
                AhelixEffective = Math.Round(AhelixEffective, U.h * 3)
                Pitch = Math.Round(Pitch, U.j)
                ShaftResistance = Math.Round(ShaftResistance, U.rF)
                QsAll = Math.Round(QsAll, U.rF)
                Height = Math.Round(Height, U.i)
                Width = Math.Round(Width, U.i)
                Bext = Math.Round(Bext, U.i)
            End If
        End Sub
        ''' <summary>
        ''' Joins the values into one line, each followed by s2, and ends the line with Pitch and a
        ''' newline. From version 214, IsRectangular and IsConcrete are inserted as Boolean text
        ''' before Pitch. Shape, Height, Width and Bext are not written, and numbers follow the
        ''' current culture.
        ''' </summary>
        Public Overloads Function ToString(ByRef s2 As String, ByRef Version As Double) As String
            ' S starts as Nothing, which VB string concatenation treats as empty.
            Dim S As String
            S += HelixDiameter & s2
            S += Me.Spacing & s2
            S += HelixThickness & s2
            S += Me.ShaftResistance & s2
            S += Me.QsAll & s2
            S += Me.AhelixEffective & s2
            If Version >= 214 Then
                S += IsRectangular() & s2
                S += IsConcrete & s2
            End If
            S += Pitch & vbNewLine
            Return S
        End Function

        ''' <summary>
        ''' Reads the fields in the order ToString writes them, passing c and STR to each
        ''' GetTextToCharNew call. Pitch is read up to the newline. Shape is always reset to
        ''' rectangular, and before version 214 IsConcrete is set to False. Height, Width and Bext
        ''' are left unchanged.
        ''' </summary>
        Public Overloads Function FromString(ByRef s As String, ByRef c As Int32, ByRef STR As String, ByRef Version As Double) As Object
            HelixDiameter = UnitConversions.GetTextToCharNew(s, c, STR)
            Spacing = UnitConversions.GetTextToCharNew(s, c, STR)
            HelixThickness = UnitConversions.GetTextToCharNew(s, c, STR)
            Me.ShaftResistance = UnitConversions.GetTextToCharNew(s, c, STR)
            Me.QsAll = UnitConversions.GetTextToCharNew(s, c, STR)
            Me.AhelixEffective = UnitConversions.GetTextToCharNew(s, c, STR)
            Shape = ShapeRectangular
            If Version >= 214 Then
                Me.IsConcrete = UnitConversions.GetTextToCharNew(s, c, STR)
            Else
                IsConcrete = False
            End If
            Pitch = UnitConversions.GetTextToCharNew(s, c, vbNewLine)
        End Function
        ''' <summary>
        ''' Writes every field, including Shape and the outline sizes that the text form leaves out,
        ''' as child elements of a HelicalAnchor element that carries ID. Values go through implicit
        ''' String conversion.
        ''' </summary>
        Public Overloads Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("HelicalAnchor")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("S", Spacing)
            x.WriteElementString("Dh", HelixDiameter)
            x.WriteElementString("Th", HelixThickness)
            x.WriteElementString("Qs", ShaftResistance)
            x.WriteElementString("QsAll", QsAll)
            x.WriteElementString("AhelixEffective", AhelixEffective)
            x.WriteElementString("Pitch", Pitch)
            x.WriteElementString("IsConcrete", IsConcrete)
            x.WriteElementString("Shape", Shape)
            x.WriteElementString("H", Height)
            x.WriteElementString("B", Width)
            x.WriteElementString("Bext", Bext)
            x.WriteEndElement()
        End Sub

    End Class
End Module
