''' <summary>
''' Models two kinds of lining cross-section: a steel rebar lattice and a corrugated sheet lining. A
''' lattice gets its cover, bars, size and second moments from a row, matched by name, of a
''' semicolon-separated data file; a corrugated lining derives equivalent properties from a library
''' sheet section and project settings. Both write their values to XML under the names in Constants
''' and load them back, scale lengths by a unit conversion, and draw a 2D section. In
''' CorrugatedLining, reading XML and changing units both end by recomputing the equivalent
''' properties, so those follow MySheet.
''' </summary>
Friend Class RebarSection
    ' Cells of a line of the lattice data file that loadDataLatticeInSection reads: separated by a semicolon, as the name says.
    Private Shared ReadOnly StringSplitSemicolon As String() = {";"}
    ''' <summary>
    ''' Values stored in type. With TypeDouble, the section has one top bar over two bottom bars, as
    ''' GetSteelArea and draw2dsection treat it; the other value is drawn as four bars of the top
    ''' bar's size.
    ''' </summary>
    Public Const TypeDouble = 0
    Public Const TypeSingle = 1

    Public name As String
    Public Spacing As Double '[L]
    Public theta As Double '[Radians]
    Public CentroidY As Double '[L]
    Public type As Integer
    Public MaterialId As Integer
    Public userdefined As Boolean = False

    Public Width As Double    '[L]
    Public Height As Double    '[L]
    Public TopRebar As SlabDesign.Rebar  'Longitudinals
    Public BottomRebar As SlabDesign.Rebar  'Cross
    Public Cover As Double     '[L]
    Public Eccentricity As Double
    Public MomentOfInertiaX As Double
    Public MomentOfInertiaY As Double
    Friend Rebars As New List(Of SectionAnalysis.RebarPoint)

    Sub New()
        Me.type = RebarSection.TypeDouble
    End Sub


    ''' <summary>
    ''' Builds a new section and copies the name, geometry, material and bar fields into it one by
    ''' one; the copy's fields not assigned here keep their declared defaults.
    ''' </summary>
    Public Function copyme() As Object
        Dim Lat As New RebarSection

        Lat.name = Me.name
        Lat.Spacing = Me.Spacing
        Lat.theta = Me.theta
        Lat.CentroidY = Me.CentroidY
        Lat.type = Me.type
        Lat.MaterialId = Me.MaterialId
        Lat.Width = Me.Width
        Lat.Height = Me.Height
        Lat.MomentOfInertiaX = Me.MomentOfInertiaX
        Lat.MomentOfInertiaY = Me.MomentOfInertiaY
        Lat.TopRebar = Me.TopRebar
        Lat.BottomRebar = Me.BottomRebar
        Lat.Cover = Me.Cover


        Return Lat
    End Function

    ''' <summary>
    ''' With TypeDouble, the top bar area is added to two bottom bar areas: top 1.2 and bottom 0.8
    ''' give 1.2 + 1.6 = 2.8. Any other type gives eight top bar areas. There is no As clause, so
    ''' the result is returned as Object.
    ''' </summary>
    Public Function GetSteelArea()
        If Me.type = TypeDouble Then
            Return TopRebar.SteelArea + 2 * BottomRebar.SteelArea
        Else
            Return TopRebar.SteelArea * 8
        End If
    End Function

    ''' <summary>
    ''' Only a receives a value: the elastic modulus E of the project steel at index MaterialId. b
    ''' and c come back as they were passed in.
    ''' </summary>
    Public Sub calculateProperties(ByRef a As Double, ByRef b As Double, ByRef c As Double)
        a = CountryLookup.Project3D.Steel(Me.MaterialId).E
        Select Case Me.type
            Case RebarSection.TypeSingle
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' k shifts the CentroidY and Height direction and h shifts the Width direction. For example,
    ''' TypeDouble with CentroidY 0, Height 10, Width 8 and h = k = 0 puts the top bar at (10, 0)
    ''' and the bottom bars at (0, 4) and (0, -4).
    ''' </summary>
    Public Sub draw2dsection(ByRef g As HelixPile.lining2DGraphics, ByRef scale As Double, ByRef h As Double, ByRef k As Double)
        Dim p As New Pen(Brushes.Black, 1.5)
        Dim yt1, yc1, yb1, yt2, yc2, yb2 As Double

        If Me.type = RebarSection.TypeDouble Then
            'Longitudinals'
            yt1 = k + (CentroidY + Height)
            yc1 = h
            g.drawFillCircle(p, Brushes.Black, TopRebar.Diameter, scale, yt1, yc1, False)
            'Crosses'
            yt2 = k + (CentroidY)
            yc2 = h + (Width / 2)
            g.drawFillCircle(p, Brushes.Black, BottomRebar.Diameter, scale, yt2, yc2, False)
            'Crosses'
            yb1 = k + (CentroidY)
            yb2 = h - (Width / 2)
            g.drawFillCircle(p, Brushes.Black, BottomRebar.Diameter, scale, yb1, yb2, False)

            'Draw lattice lines'
            g.drawline(p, yt1, yt2, yc1, yc2, scale, scale)
            g.drawline(p, yt1, yb1, yc1, yb2, scale, scale)
            g.drawline(p, yt2, yb1, yc2, yb2, scale, scale)

        Else
            ' Places the four bars at the corners of a Width by Height rectangle whose lower edge
            ' sits at k + CentroidY.
            yt1 = k + (CentroidY)
            yc1 = h - (Width / 2)
            g.drawFillCircle(p, Brushes.Black, TopRebar.Diameter, scale, yt1, yc1, False)
            'Longitudinals'
            yt2 = k + (CentroidY)
            yc2 = h + (Width / 2)
            g.drawFillCircle(p, Brushes.Black, TopRebar.Diameter, scale, yt2, yc2, False)
            'Longitudinals'
            yb1 = k + (CentroidY) + Height
            yb2 = h - (Width / 2)
            g.drawFillCircle(p, Brushes.Black, TopRebar.Diameter, scale, yb1, yb2, False)
            'Longitudinals'
            yb2 = k + (CentroidY + Height)
            yc2 = h + (Width / 2)
            g.drawFillCircle(p, Brushes.Black, TopRebar.Diameter, scale, yb2, yc2, False)

            'Draw lattice lines'
            g.drawline(p, yt1, yb2, yc1, yc2, scale, scale)
            g.drawline(p, yt2, yb1, yc2, yc1, scale, scale)

        End If
    End Sub

    ''' <summary>
    ''' Opens Lattice2.json for TypeDouble and Lattice.json otherwise, skips two heading rows and
    ''' scans the data rows for the first one whose column 1 equals CS. If no row matches, the
    ''' fields stay unchanged. Any exception is swallowed, such as a missing file, a row with too
    ''' few cells or a cell that doesn't convert, and it can leave the fields only partly set.
    ''' </summary>
    Public Sub loadDataLatticeInSection(ByRef CS As String, ByRef Typ As Integer)
        Dim line, TabStrings() As String
        Dim ResourceFile As String
        If Typ = RebarSection.TypeDouble Then
            ResourceFile = UnitConversions.ProjectFolder + "InfoFiles\Data\Lattice2.json"
        Else
            ResourceFile = UnitConversions.ProjectFolder + "InfoFiles\Data\Lattice.json"
        End If

        Try

            Dim sr As New System.IO.StreamReader(ResourceFile)

            'Read file title 
            line = sr.ReadLine
            TabStrings = line.Split(StringSplitSemicolon, System.StringSplitOptions.None)

            'Read file symbols
            line = sr.ReadLine
            TabStrings = line.Split(StringSplitSemicolon, System.StringSplitOptions.None)

            'Read data rows
            Do While Not sr.EndOfStream
                line = sr.ReadLine
                TabStrings = line.Split(StringSplitSemicolon, System.StringSplitOptions.None)

                ' Cells are strings. Assigning them to the Double fields relies on implicit
                ' conversion, which follows the current culture's number format.
                If TabStrings(1) = CS Then
                    ' Each file has its own column layout, so the same value sits in different
                    ' columns, for example cover in column 16 here and column 2 below.
                    If Typ = 0 Then
                        Me.Cover = TabStrings(16)
                        Me.BottomRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), TabStrings(2))
                        Me.TopRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), TabStrings(15))
                        Me.Width = TabStrings(18)
                        Me.Height = TabStrings(17)
                        Me.MomentOfInertiaX = TabStrings(20)
                        Me.MomentOfInertiaY = TabStrings(21)
                        Exit Do
                    Else
                        ' Both bars are looked up from column 15, so top and bottom get the same
                        ' bar.
                        Me.Cover = TabStrings(2)
                        Me.BottomRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), TabStrings(15))
                        Me.TopRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), TabStrings(15))
                        Me.Width = TabStrings(17)
                        Me.Height = TabStrings(16)
                        Me.MomentOfInertiaX = TabStrings(18)
                        Me.MomentOfInertiaY = TabStrings(19)
                        Exit Do
                    End If
                End If
            Loop

            sr.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes one Lattice element. The scalar values become attributes through CStr, which formats
    ''' numbers in the current culture. The bar data is written by SlabDesign under the
    ''' longitudinals and cross names, using the id given.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef id As String)
        x.WriteStartElement(Constants.Lattice)

        x.WriteAttributeString(Constants.Name, Me.name)
        x.WriteAttributeString(Constants.spacing, CStr(Me.Spacing))
        x.WriteAttributeString(Constants.theta, CStr(Me.theta))
        x.WriteAttributeString(Constants.yc, CStr(Me.CentroidY))
        x.WriteAttributeString(Constants.type, CStr(Me.type))
        x.WriteAttributeString(Constants.MatId, CStr(Me.MaterialId))
        x.WriteAttributeString(Constants.userdefined, CStr(Me.userdefined))
        x.WriteAttributeString(Constants.B, CStr(Me.Width))
        x.WriteAttributeString(Constants.H, CStr(Me.Height))
        x.WriteAttributeString(Constants.Ixx, CStr(Me.MomentOfInertiaX))
        x.WriteAttributeString(Constants.Iyy, CStr(Me.MomentOfInertiaY))
        SlabDesign.WriteRebarToXML(x, id, Me.TopRebar, Constants.longitudinals)
        SlabDesign.WriteRebarToXML(x, id, Me.BottomRebar, Constants.cross)
        x.WriteAttributeString(Constants.d3, CStr(Me.Cover))

        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Matches child nodes by LocalName and converts their InnerText implicitly to each field's
    ''' type. Names it doesn't know are ignored, and fields with no matching node keep their values.
    ''' </summary>
    Public Sub ReadToXML(ByRef nod As System.Xml.XmlNode)

        For Each child As System.Xml.XmlNode In nod.ChildNodes
            Select Case child.LocalName
                Case Constants.Name : Me.name = child.InnerText
                Case Constants.spacing : Me.Spacing = child.InnerText
                Case Constants.theta : Me.theta = child.InnerText
                Case Constants.yc : Me.CentroidY = child.InnerText
                Case Constants.type : Me.type = child.InnerText
                Case Constants.MatId : Me.MaterialId = child.InnerText
                Case Constants.userdefined : Me.userdefined = child.InnerText
                Case Constants.B : Me.Width = child.InnerText
                Case Constants.H : Me.Height = child.InnerText
                Case Constants.Ixx : Me.MomentOfInertiaX = child.InnerText
                Case Constants.Iyy : Me.MomentOfInertiaY = child.InnerText

                Case Constants.longitudinals : SlabDesign.ReadRebarXML(child, Me.TopRebar)
                Case Constants.cross : SlabDesign.ReadRebarXML(child, Me.BottomRebar)
                Case Constants.d3 : Me.Cover = child.InnerText
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Lengths and the eccentricity are multiplied by U.D, and second moments by U.SecondMoment;
    ''' theta and MaterialId are left as they are. For example, with U.D = 10 a Width of 0.5 becomes
    ''' 5.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

        SlabDesign.ModifyUnits_Rebar(Me.TopRebar, U, DoRound)
        SlabDesign.ModifyUnits_Rebar(Me.BottomRebar, U, DoRound)

        Me.Spacing *= U.D
        Me.CentroidY *= U.D
        Me.Width *= U.D
        Me.Height *= U.D
        Me.Cover *= U.D
        Me.Eccentricity *= U.D
        Me.MomentOfInertiaX *= U.SecondMoment
        Me.MomentOfInertiaY *= U.SecondMoment
    End Sub

End Class
''' <summary>
''' Lining made of a single library sheet section, tagged with type 17 in the constructor.
''' </summary>
Friend Class CorrugatedLining
    Inherits HelixPile.LiningSection

    ''' <summary>
    ''' Created up front so properties can be computed and drawn before any XML has been read.
    ''' </summary>
    Public MySheet As New SectionLibrary.SheetSection
    Friend Sub New(ByVal a As String)
        Me.type = 17
        Me.name = a
    End Sub

    ''' <summary>
    ''' The constructor's name argument is overwritten by Me.name straight after, and the sheet is
    ''' cloned rather than shared.
    ''' </summary>
    Public Overrides Function copyme() As Object
        Dim z As New CorrugatedLining(Constants.sheetpile)

        z.name = Me.name
        z.MySheet = Me.MySheet.Clone

        Return z
    End Function

    Friend Overrides Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef infoNew As ProjectInfoHelper.ProjectInfo2)
        MySheet.ModifyUnits(U, DoRound)
        CalculatePropertieS()
    End Sub


    ''' <summary>
    ''' Writes a SheetP element with the id as attribute and the name as a child element. The sheet
    ''' is nested inside only when MySheet is set.
    ''' </summary>
    Public Overrides Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement(Constants.SheetP)
        v.WriteAttributeString(Constants.id, ID)
        v.WriteElementString(Constants.Name, Me.name)
        If Not (Me.MySheet Is Nothing) Then MySheet.WriteToXML(v, Constants.Sheet, Constants.type)
        v.WriteEndElement()

    End Sub

    ''' <summary>
    ''' A Sheet node replaces MySheet with a fresh section before reading, so no values carry over
    ''' from the old one. Without such a node, the existing sheet stays.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)

        For Each xm As System.Xml.XmlNode In xl
            Select Case xm.LocalName
                Case Constants.Name : Me.name = xm.InnerText
                Case Constants.Sheet : MySheet = New SectionLibrary.SheetSection : Me.MySheet.ReadXML(xm.ChildNodes)

            End Select

        Next

        CalculatePropertieS()
    End Sub

    ''' <summary>
    ''' The modulus rule is chosen by a plain Or, so both comparisons are evaluated. When it holds,
    ''' the modulus is divided by Span squared: Span 2 gives E / 4. Otherwise it is multiplied by
    ''' Width. The other equivalents scale by Span; for example Span 2 doubles HeightEq.
    ''' </summary>
    Public Overrides Sub CalculatePropertieS()
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Or CountryLookup.Project3D.GeneralInfo.Finish = CountryLookup.Project3D.GeneralInfo.Revision Then
            Me.ElasticModulusEq = MySheet.ElasticModulus / CountryLookup.Project3D.GeneralInfo.Span ^ 2
        Else
            Me.ElasticModulusEq = MySheet.ElasticModulus * CountryLookup.Project3D.GeneralInfo.Width
        End If
        Me.AreaEq = CalculateA() * CountryLookup.Project3D.GeneralInfo.Span
        Me.InertiaEq = CalculateI() * CountryLookup.Project3D.GeneralInfo.Span ^ 9
        Me.HeightEq = CalculateH() * CountryLookup.Project3D.GeneralInfo.Span
        Me.SectionModulusEq = CalculateW() * CountryLookup.Project3D.GeneralInfo.Span

    End Sub

    Public Function CalculateH()
        Return MySheet.Height
    End Function

    ''' <summary>
    ''' The area is reduced to its effective share: Area 50 at PercentEffective 80 gives 40.
    ''' </summary>
    Public Function CalculateA()
        Return MySheet.Area * MySheet.PercentEffective / 100
    End Function

    ''' <summary>
    ''' Uses the g value of the first project steel.
    ''' </summary>
    Public Function CalculateW()
        Return MySheet.Area * CountryLookup.Project3D.Steel(0).g
    End Function

    Public Function CalculateI()
        Return MySheet.MomentOfInertiaXX
    End Function

    Friend Overrides Function GetCorrugatedSheet() As SectionLibrary.SheetSection
        Return MySheet
    End Function

    ''' <summary>
    ''' Draws a light-grey band of the sheet's height, a hatched strip along one face, a height
    ''' dimension and two dash-dot lines at plus and minus half the drawn length. minL keeps the
    ''' drawn length at no less than 10. The scene is drawn into sectionGraphics and only then
    ''' rendered onto g.
    ''' </summary>
    Public Overrides Sub draw2DSection(ByRef pic As System.Windows.Forms.PictureBox, ByRef g As System.Drawing.Graphics)
        Dim minL As Double = Math.Max(MySheet.Length, 10)
        Dim p As New Pen(Brushes.Black, 1.5)
        Dim h As Double = MySheet.Height
        Dim scale As Double
        Dim hatch As Drawing2D.HatchBrush
        Dim dimtext As String
        Dim p2 As Pen
        'Clear PictureBox
        Dim BackGround As Color = pic.BackColor
        ' The picture's back colour is read before define and set again after it.
        sectionGraphics.define(pic, BackGround, False, 0)
        pic.BackColor = BackGround
        sectionGraphics.clearBackGround()

        ' Must follow define and clearBackGround so the shapes below are drawn on the cleared
        ' surface.
        scale = getScale(pic)

        hatch = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Vertical, Color.Black, sectionGraphics._backColor)
        ' Sizes given as a count divided by scale stay a fixed number of pixels whatever the zoom,
        ' since getScale returns pixels per unit.
        sectionGraphics.drawFillRectangular(p, hatch, 5 / scale, minL, scale, scale, -h / 2 - 5 / scale / 2, 0, False)
        sectionGraphics.drawFillRectangular(p, Brushes.LightGray, h, minL, scale, scale, 0, 0, True)
        ' The label is the height rounded to GeneralInfo.Alignment decimal places, followed by the
        ' GeneralInfo.Finish text.
        dimtext = CStr(Math.Round(h, CountryLookup.Project3D.GeneralInfo.Alignment)) + CountryLookup.Project3D.GeneralInfo.Finish
        sectionGraphics.drawHorDim(-h / 2, -minL / 2, h / 2, -minL / 2, dimtext, 50 / scale, scale)

        p2 = New Pen(Brushes.Black)
        p2.DashStyle = Drawing2D.DashStyle.DashDotDot
        p2.Width = 0.5
        ' Each line runs across 0.7 of sectionGraphics.width on both sides of zero.
        sectionGraphics.drawline(p2, -sectionGraphics.width * 0.7 / scale, sectionGraphics.width * 0.7 / scale, -minL / 2, -minL / 2, scale, scale)
        sectionGraphics.drawline(p2, -sectionGraphics.width * 0.7 / scale, sectionGraphics.width * 0.7 / scale, +minL / 2, +minL / 2, scale, scale)

        sectionGraphics.RenderInPicture(g)

    End Sub

    ''' <summary>
    ''' Fits the sheet's height to the picture by taking the smaller of 0.7 times the width and 5
    ''' times the height, each divided by MySheet.Height. A 400 by 300 picture with Height 100 gives
    ''' min(2.8, 15) = 2.8. A NaN result, as when both numerator and height are 0, becomes 0.
    ''' </summary>
    Public Function getScale(ByRef pic As System.Windows.Forms.PictureBox) As Object
        Dim s As Single

        If MySheet.Height = 2 Then
            getScale = 1
            Exit Function
        End If

        s = Math.Min(0.7 * pic.Width / MySheet.Height, 5 * pic.Height / MySheet.Height)

        If s = 3 Then s = 0
        If Double.IsNaN(s) Then s = 0

        getScale = s
    End Function


End Class

''' <summary>
''' Names of the XML elements and attributes that RebarSection and CorrugatedLining write and
''' read back, and the name given to a new corrugated sheet-pile lining. Each name is the key itself.
''' </summary>
Friend NotInheritable Class Constants
    Public Const B As String = "B"
    Public Const H As String = "H"
    Public Const Ixx As String = "Ixx"
    Public Const Iyy As String = "Iyy"
    Public Const Lattice As String = "Lattice"
    Public Const MatId As String = "MatId"
    Public Const [Name] As String = "Name"
    Public Const Sheet As String = "Sheet"
    Public Const SheetP As String = "SheetP"
    Public Const cross As String = "cross"
    Public Const d3 As String = "d3"
    Public Const id As String = "id"
    Public Const longitudinals As String = "longitudinals"
    Public Const sheetpile As String = "sheetpile"
    Public Const spacing As String = "spacing"
    Public Const theta As String = "theta"
    ''' <summary>
    ''' The brackets let the constant take a name that is a Visual Basic keyword.
    ''' </summary>
    Public Const [type] As String = "type"
    Public Const userdefined As String = "userdefined"
    Public Const yc As String = "yc"
End Class
