' Defines helical plate records for piles and helpers for pile type codes and low/average/high
' interpolation. Helical_Plate holds one plate's input geometry and capacities; it changes units,
' copies, computes net bearing area, and saves to and loads from delimited text and XML.
' HelicPlatePositioned and HelicPlateResults place a plate along the pile and draw it as one pen
' stroke tilted by the pile angle. HelicPlateResults also keeps per-stage capacity and soil
' arrays, which RedimStages must size before any stage index is used.
Imports HelixPile.MOD_HelicalPileResults

Imports System.Xml


Partial Module MOD_Helical


    Public Class Helical_Plate
        Public S As Double

        Public Dh As Double

        Public Th As Double
        Public Qs As Double
        Public QsAll As Double
        Public AhelixEffective As Double

        Public Pitch As Double
        Public IsConcrete As Boolean

        Public Const SHAPE_CIRCULAR As Integer = 0
        Public Const SHAPE_SQUARE As Integer = 1
        Public Const SHAPE_RECT As Integer = 2
        Public Const SHAPE_RECT_TWOBLADE As Integer = 3

        Public Shape As Integer

        Public H As Double

        Public B As Double
        Public Bext As Double

        ''' <summary>
        ''' Dh is set before S, so the default spacing is 3 × 8 = 24.
        ''' </summary>
        Sub New()
            Dh = 8
            S = 3 * Dh
            Th = 0.5
            Qs = 80
            QsAll = 40
            AhelixEffective = 1
            Pitch = 3
            Me.Shape = SHAPE_CIRCULAR
        End Sub

        ''' <summary>
        ''' Every shape other than circular counts as rectangular, including square and two-blade
        ''' plates.
        ''' </summary>
        Public Function IsRectangular() As Boolean
            If Me.Shape = SHAPE_CIRCULAR Then
                IsRectangular = False
            Else
                IsRectangular = True
            End If
        End Function

        ''' <summary>
        ''' Each field is scaled by the factor for its kind. S uses U.L, the plate thicknesses and
        ''' diameter use U.Dx, and AhelixEffective uses U.L squared because it is an area. Qs and
        ''' QsAll use U.PoissonRatio, and H, B and Bext use U.D. Shape and IsConcrete are unit-free
        ''' and left alone. Each call multiplies again, so two calls convert twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            S *= U.L
            Dh *= U.Dx

            Th *= U.Dx

            Pitch *= U.Dx

            AhelixEffective *= (U.L) ^ 2
            Qs *= U.PoissonRatio

            QsAll *= U.PoissonRatio
            H *= U.D

            B *= U.D
            Bext *= U.D

            'Can return rounded values for security on input only
            If DoRound = True Then
                S = Math.Round(S, U.h)
                Dh = Math.Round(Dh, U.j)

                Th = Math.Round(Th, U.j)

                ' Twice U.h decimals are kept for the area, to match the squared length factor.
                AhelixEffective = Math.Round(AhelixEffective, 2 * U.h)
                Pitch = Math.Round(Pitch, U.j)

                Qs = Math.Round(Qs, U.rF)
                QsAll = Math.Round(QsAll, U.rF)

                H = Math.Round(H, U.i)
                B = Math.Round(B, U.i)

                Bext = Math.Round(Bext, U.i)
            End If
        End Sub

        ''' <summary>
        ''' Fields are joined with D in a fixed order, and Pitch closes the record with a newline.
        ''' From MyVER 8.18 on, IsRectangular and IsConcrete are inserted before Pitch. H, B, Bext
        ''' and Shape are not written here; only WriteToXML carries them.
        ''' </summary>
        Public Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            ToString = ""
            ToString = ToString & Dh & D
            ToString = ToString & S & D
            ToString = ToString & Th & D
            ToString = ToString & Qs & D

            ToString = ToString & QsAll & D
            ToString = ToString & AhelixEffective & D

            If MyVER >= 8.18 Then
                ToString = ToString & IsRectangular() & D

                ToString = ToString & IsConcrete & D

            End If
            ToString = ToString & Pitch & ControlChars.NewLine
        End Function

        ''' <summary>
        ''' Reads Dh, S, Th, Qs, QsAll and AhelixEffective in turn, then IsConcrete when MyVER is
        ''' 8.18 or more, then Pitch up to the newline. nST is passed by reference to every read.
        ''' Text values become numbers or booleans through implicit conversion.
        ''' </summary>
        Public Function FromString(ByRef e1 As String, ByRef nST As Integer, ByRef D As String, ByRef MyVER As Double)
            Dh = ModMain.GetTextToCharNew(e1, nST, D)
            S = ModMain.GetTextToCharNew(e1, nST, D)
            Th = ModMain.GetTextToCharNew(e1, nST, D)
            Qs = ModMain.GetTextToCharNew(e1, nST, D)

            QsAll = ModMain.GetTextToCharNew(e1, nST, D)
            AhelixEffective = ModMain.GetTextToCharNew(e1, nST, D)
            ' The text record carries no shape, so the plate is reset to circular rather than
            ' keeping an earlier shape.
            Me.Shape = SHAPE_CIRCULAR
            If MyVER >= 8.18 Then

                Me.IsConcrete = ModMain.GetTextToCharNew(e1, nST, D)

            Else
                Me.IsConcrete = False

            End If

            Pitch = ModMain.GetTextToCharNew(e1, nST, ControlChars.NewLine)
        End Function

        ''' <summary>
        ''' Writes one HelicalPlate element with the given ID attribute. Each field becomes a child
        ''' element through implicit conversion to string, including Shape and the rectangular
        ''' dimensions.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            x.WriteStartElement("HelicalPlate")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("S", S)
            x.WriteElementString("Dh", Dh)
            x.WriteElementString("Th", Th)
            x.WriteElementString("Qs", Qs)
            x.WriteElementString("QsAll", QsAll)

            x.WriteElementString("AhelixEffective", AhelixEffective)
            x.WriteElementString("Pitch", Pitch)

            x.WriteElementString("IsConcrete", Me.IsConcrete)
            x.WriteElementString("Shape", Me.Shape)


            x.WriteElementString("H", Me.H)
            x.WriteElementString("B", Me.B)
            x.WriteElementString("Bext", Me.Bext)
            x.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Children are matched by local name, so their order is free and unknown elements are
        ''' ignored. A field with no element keeps its current value.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As XmlNode)
            For Each N As XmlNode In xL.ChildNodes
                Select Case N.LocalName
                    Case "S"
                        S = N.InnerText
                    Case "Dh"
                        Dh = N.InnerText
                    Case "Th"
                        Th = N.InnerText
                    Case "Qs"
                        Qs = N.InnerText
                    Case "QsAll"
                        QsAll = N.InnerText
                    Case "AhelixEffective"
                        AhelixEffective = N.InnerText
                    Case "Pitch"
                        Pitch = N.InnerText
                    ' The IsRectangular element maps True to SHAPE_RECT and False to circular. If
                    ' a Shape element is also present, whichever comes later in the node list
                    ' decides the shape.
                    Case "IsRectangular"
                        Dim yy As Boolean = N.InnerText
                        Me.Shape = SHAPE_CIRCULAR
                        If yy = True Then Me.Shape = SHAPE_RECT
                    Case "IsConcrete"
                        Me.IsConcrete = N.InnerText
                    Case "Shape"
                        Me.Shape = N.InnerText
                    Case "H"
                        Me.H = N.InnerText
                    Case "B"
                        Me.B = N.InnerText
                    Case "Bext"
                        Me.Bext = N.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' H2 is by reference, so a Nothing target is replaced by a new plate and handed back to
        ''' the caller. All fields are copied.
        ''' </summary>
        Public Sub CopyTo(ByRef H2 As Helical_Plate)
            If H2 Is Nothing Then H2 = New Helical_Plate
            H2.S = S
            H2.Dh = Dh
            H2.Th = Th
            H2.Qs = Qs
            H2.QsAll = QsAll
            H2.AhelixEffective = AhelixEffective

            H2.Pitch = Pitch
            H2.IsConcrete = Me.IsConcrete
            H2.H = Me.H

            H2.B = Me.B
            H2.Bext = Me.Bext
            H2.Shape = Me.Shape
        End Sub

        ''' <summary>
        ''' Returns net plate area: the gross outline minus the shaft cross-section. The shaft area
        ''' defaults to a circle of diameter Dpipe; a positive Ashaft replaces it. The shaft area is
        ''' subtracted before scaling by MyI.ConvDX squared, so it is taken in the same units as Dh.
        ''' Example: circular, Dh 8, Dpipe 3, ConvDX 1 gives 50.27 − 7.07 = 43.20. A Shape value
        ''' outside the four cases leaves the result at 0.
        ''' </summary>
        Public Overloads Function RecalculateArea(ByRef Dpipe As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByVal Ashaft As Double = -1) As Double

            Dim Asubtract As Double
            Asubtract = Math.PI * 0.25 * (Dpipe) ^ 2

            If Ashaft > 0 Then Asubtract = Ashaft

            Select Case Me.Shape
                Case SHAPE_CIRCULAR
                    RecalculateArea = MyI.ConvDX ^ 2 * (0.25 * Math.PI * (Dh) ^ 2 - Asubtract)

                Case SHAPE_RECT
                    RecalculateArea = (Dh * B - Asubtract) * MyI.ConvDX ^ 2

                Case SHAPE_SQUARE
                    RecalculateArea = ((Dh) ^ 2 - Asubtract) * MyI.ConvDX ^ 2

                Case SHAPE_RECT_TWOBLADE
                    ' The two-blade outline is a trapezoid whose parallel sides are B and Bext
                    ' with height Dh. XC is a fixed multiplier of 1.
                    Dim XC As Double = 1
                    'Assume 1 m

                    RecalculateArea = (XC * (Bext + B) * 0.5 * Dh - Asubtract) * MyI.ConvDX ^ 2

            End Select

            ' A shaft wider than the plate gives a negative difference, clamped to 0. The area is
            ' then rounded to one more decimal than MyI.RoundA.
            RecalculateArea = Math.Max(RecalculateArea, 0)
            RecalculateArea = Math.Round(RecalculateArea, MyI.RoundA + 1)
        End Function

    End Class

    ''' <summary>
    ''' Holds a plate placed at X, Y, Z with its drawing geometry. IsVirtualPlate starts False.
    ''' </summary>
    Public Class HelicPlatePositioned
        Public Z As Double
        Public X As Double

        Public Y As Double
        Public IsVirtualPlate As Boolean

        Sub New()
            Me.IsVirtualPlate = False
        End Sub


        Public D As Double

        Public T As Double
        Public Pitch As Double
        Public Ah As Double
        Public Shape As Integer

        Public Const SHAPE_CIRCULAR As Integer = 0
        Public Const SHAPE_SQUARE As Integer = 1
        Public Const SHAPE_RECT As Integer = 2
        Public Const SHAPE_RECT_TWOBLADE As Integer = 3

        Public IsRectangular As Boolean

        Public H As Double

        Public B As Double
        Public Bext As Double

        ''' <summary>
        ''' Draws the plate as one line centred on the mapped (X, Z) point. The half-length vector
        ''' combines Pitch and the plate width, rotated by the pile angle H.Angle in degrees.
        ''' Example: angle 0, Pitch 3, D 8, both scales 2, ConvDX 1 gives DX 3 and DY 8, so the line
        ''' runs from (XP−3, YP−8) to (XP+3, YP+8).
        ''' </summary>
        Public Sub Draw(ByRef MyN As Integer, ByRef g As Graphics, ByRef H As Helical_Pile, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, MyPen As Pen)
            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale

            Dim FI As Double = H.Angle * Math.PI / 180

            Dim xD As Double = D

            ' Two-blade plates use the wider of B and Bext as the drawn width instead of D.
            If Me.Shape = SHAPE_RECT_TWOBLADE Then xD = Math.Max(Me.Bext, Me.B)

            Dim DX As Double = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Cos(FI) + 0.5 * ScaleX * xD * MyI.ConvDX * Math.Sin(FI)
            Dim DY As Double = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Sin(FI) + 0.5 * ScaleX * xD * MyI.ConvDX * Math.Cos(FI)
            ' The stroke is never thinner than 2 pixels, so thin plates stay visible at small
            ' scales.
            Dim ST As Double = Math.Max(2, ScaleX * T * MyI.ConvDX)

            Dim XP As Integer = Xo + (X - MyG.Xmin) * ScaleX
            ' Pixel rows count down from MyG.Ymax, so a larger Z is drawn higher.
            Dim YP As Integer = Yo + (MyG.Ymax - Z) * ScaleY
            Dim X1 As Integer = XP - DX
            Dim Y1 As Integer = YP - DY
            Dim X2 As Integer = XP + DX
            Dim Y2 As Integer = YP + DY


            ' The width is set on the caller's pen and stays set after the call.
            MyPen.Width = ST
            g.DrawLine(MyPen, X1, Y1, X2, Y2)

        End Sub

    End Class

    Partial Public Class HelicPlateResults
        Public Z As Double
        Public X As Double
        Public Y As Double
        Public D As Double
        Public T As Double
        Public Pitch As Double
        Public Ah As Double
        Public IsRectangular As Boolean

        Public H As Double


        'Maybe not needed anymore...
        Public DoNotConsiderInCylinder As Boolean = False

        ''' <summary>
        ''' These and the following arrays are indexed by stage, from 0 to the n given to
        ''' RedimStages.
        ''' </summary>
        Public CAPGEO() As Double 'Capacities
        Public CAPGEOULT() As Double 'Capacities
        Public CAPGEO_TENS() As Double 'Capacities
        Public CAPGEOULT_TENS() As Double 'Capacities
        Public CAPSTR() As Double


        Public V_SVE() As Double

        Public c() As Double
        Public nQ() As Double
        Public PHI() As Double

        Public MySL() As EarthPressure.SoilLayer2

        Public Esoil() As Double
        Public Gsoil() As Double
        Public MyNSPT() As Double
        Public MyNSPT_TENS() As Double

        Public MyXML() As FormulaFormatting.FractionBuilder

        Public MyPY() As PYresponse
        Public MyPYtension() As PYresponse

        Sub New()

        End Sub

        ''' <summary>
        ''' ReDim without Preserve discards earlier stage data and gives n + 1 entries. Numeric
        ''' arrays start at zero. Soil layers and fraction builders get new objects, and the PY
        ''' arrays are left with empty entries.
        ''' </summary>
        Public Sub RedimStages(ByRef n As Integer)
            ReDim Me.CAPGEO(n)
            ReDim Me.CAPGEOULT(n)
            ReDim Me.CAPGEO_TENS(n)
            ReDim Me.CAPGEOULT_TENS(n)

            ReDim Me.CAPSTR(n)
            ReDim Me.V_SVE(n)

            ReDim Me.c(n)
            ReDim Me.nQ(n)
            ReDim Me.PHI(n)

            ReDim Me.MySL(n)

            ReDim Me.Esoil(n)
            ReDim Me.Gsoil(n)
            ReDim Me.MyNSPT(n)
            ReDim Me.MyNSPT_TENS(n)

            ReDim Me.MyXML(n)


            ReDim Me.MyPY(n)
            ReDim Me.MyPYtension(n)


            For i As Integer = 0 To n
                Me.MySL(i) = New EarthPressure.SoilLayer2
                ' SPT counts start at −1, not the zero the other numeric arrays get.
                Me.MyNSPT(i) = -1
                Me.MyNSPT_TENS(i) = -1
                Me.MyXML(i) = New FormulaFormatting.FractionBuilder


            Next


        End Sub

        ''' <summary>
        ''' Same geometry as HelicPlatePositioned.Draw, except the origin comes from MyI.Left and
        ''' MyI.Top. It always uses D, whatever the shape.
        ''' </summary>
        Public Sub Draw(ByRef MyN As Integer, ByRef g As Graphics, ByRef H As Helical_Pile, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, MyPen As Pen)
            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale

            Dim FI As Double = H.Angle * Math.PI / 180

            Dim DX As Double = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Cos(FI) + 0.5 * ScaleX * D * MyI.ConvDX * Math.Sin(FI)
            Dim DY As Double = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Sin(FI) + 0.5 * ScaleX * D * MyI.ConvDX * Math.Cos(FI)
            Dim ST As Double = Math.Max(2, ScaleX * T * MyI.ConvDX)

            Dim XP As Integer = Xo + (X - MyI.Left) * ScaleX
            Dim YP As Integer = Yo + (MyI.Top - Z) * ScaleY
            Dim X1 As Integer = XP - DX
            Dim Y1 As Integer = YP - DY
            Dim X2 As Integer = XP + DX
            Dim Y2 As Integer = YP + DY


            MyPen.Width = ST
            g.DrawLine(MyPen, X1, Y1, X2, Y2)

        End Sub

    End Class

    ''' <summary>
    ''' Clears the caller's array, then has CodeTables.Import_Magnum fill it for the project's
    ''' current unit system.
    ''' </summary>
    Public Sub SetOnlyMagnum(ByRef H() As Helical_Anchor)
        Dim ut As Integer
        ut = MOD_3D_Project.GeneralInfo.UnitSystem
        H = Nothing
        CodeTables.Import_Magnum(H, ut)
    End Sub

    ''' <summary>
    ''' Clamps every anchor's pile index to the range 0 to the upper bound of
    ''' ModMain.HelicalAnchors. Min is applied before Max, so an empty HelicalAnchors (upper bound
    ''' −1) still leaves index 0.
    ''' </summary>
    Public Sub CheckAllHelicalPileIndexes(ByRef DS() As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        Dim j As Integer
        Dim myH As Integer = ModMain.HelicalAnchors.GetUpperBound(0)

        Dim myUB As Integer = DS.GetUpperBound(0)


        For i = 0 To myUB
            For j = 0 To DS(i).Anchors3.Count - 1
                DS(i).Anchors3(j).MyPile.Index = Math.Min(myH, DS(i).Anchors3(j).MyPile.Index)
                DS(i).Anchors3(j).MyPile.Index = Math.Max(DS(i).Anchors3(j).MyPile.Index, 0)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Piecewise linear interpolation in which 0 gives Qlow, 50 gives Qave and 100 gives Qhigh.
    ''' Example: Qlow 10, Qave 20, Qhigh 40 at 75 gives 20 + 20 × 25 / 50 = 30; at 25 it gives 20 +
    ''' 10 × (−25) / 50 = 15. Inputs outside 0 to 100 extrapolate along the end segments.
    ''' </summary>
    Public Function ReturnValBetweenLowAveHigh(ByRef Qlow As Double, ByRef Qave As Double, ByRef Qhigh As Double, ByVal PercFromLow As Double)
        Dim r As Double = PercFromLow - 50
        If r <= 0 Then
            ReturnValBetweenLowAveHigh = Qave + (Qave - Qlow) * r / 50
        Else
            ReturnValBetweenLowAveHigh = Qave + (Qhigh - Qave) * r / 50
        End If

    End Function

    ''' <summary>
    ''' Helical uses code −1. Code 0 and any unlisted code read as "Not defined".
    ''' </summary>
    Public Function GetPileTypeDescription(ByRef PileInstallMethod As Integer) As String
        Select Case PileInstallMethod
            Case -1
                GetPileTypeDescription = "Helical"
            Case 3
                GetPileTypeDescription = "Caisson"
            Case 5
                GetPileTypeDescription = "CFA"
            Case 1
                GetPileTypeDescription = "Drilled"
            Case 2
                GetPileTypeDescription = "Driven"
            Case 4
                GetPileTypeDescription = "Micropile"
            Case 6
                GetPileTypeDescription = "Drill in Displacement"
            Case Else
                GetPileTypeDescription = "Not defined"

        End Select
    End Function

    ''' <summary>
    ''' Inverse of GetPileTypeDescription, matched case-insensitively. Unknown text returns 0, which
    ''' GetPileTypeDescription reports as "Not defined".
    ''' </summary>
    Public Function EncodeInstallationMethod(ByVal method As String) As Integer
        Select Case method.ToLower
            Case "drilled"
                Return 1
            Case "driven"
                Return 2
            Case "caisson"
                Return 3
            Case "cfa"
                Return 5
            Case "micropile"
                Return 4
            Case "drill in displacement"
                Return 6
            Case "helical"
                Return -1
            Case Else
                Return 0
        End Select
    End Function


End Module
