''' <summary>
''' Models a sheet-pile row built from two sections, Primary and Secondary, and draws, stores and
''' loads it. Each Draw overload picks a layout from TYPE. For each piece, SetSheetBaseCoord builds
''' an outline polygon in sketch coordinates, shifts it and rotates it, then GenAndDrawSheetPath
''' maps it to screen points and fills and outlines it. ReadFromDatabase and PopulateList read
''' tab-separated catalogue files chosen by layout, and a loaded row is converted to the project's
''' unit system. The text and XML round trips write TYPE first, then Secondary, then Primary, and
''' the readers rely on that order or on those element names.
''' </summary>
Module SheetPileModule
''' <summary>
''' Holds two sections and a layout code; the storage and unit operations handle both sections
''' together, Secondary before Primary.
''' </summary>
Public Class SheetPile
    'Угловые шпунты
    Public Secondary As SheetPileTools.SheetPileSection
    ''' <summary>
    ''' Primary supplies every dimension the drawing routines read (Tf, Height, FlangeWidth, Tw,
    ''' Alpha, Shape); Secondary is only stored, converted and serialized here.
    ''' </summary>
    Public Primary As SheetPileTools.SheetPileSection

    'Тип шпунтового ряда
    Public TYPE As Integer
    Public Const LayoutSymmetric = 0
    Public Const LayoutOffset = 1

    ''' <summary>
    ''' Gives both designations a defined empty value before any catalogue, text or XML read fills
    ''' them.
    ''' </summary>
    Public Sub New()
        Me.Secondary.Designation = ""
        Me.Primary.Designation = ""
    End Sub

    ''' <summary>
    ''' Draws the row using a plain scale factor and Primary's dimensions only; a TYPE other than
    ''' the two layout constants draws nothing.
    ''' </summary>
    Public Sub Draw(ByRef gr As System.Drawing.Graphics, ByRef originX As Integer, ByRef originY As Integer, ByRef fillColor As System.Drawing.Color, ByRef backColor As System.Drawing.Color, ByRef angleDeg As Double, ByRef scale As Double)
        Dim path1 As New System.Drawing.Drawing2D.GraphicsPath
        Dim path2 As New System.Drawing.Drawing2D.GraphicsPath
        Dim coordsX() As Double, coordsY() As Double
        Dim sheetPen As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim fillBrush As New System.Drawing.SolidBrush(fillColor)
        Dim backBrush As New System.Drawing.SolidBrush(backColor)
        Dim angle As Double
        ' Converts degrees to radians, so 90 becomes about 1.5708; a zero angle leaves angle at 0,
        ' which lets SetSheetBaseCoord skip rotation entirely.
        If angleDeg <> 0 Then
            angle = angleDeg * Math.PI / 180
        End If
        Dim labelFont As New System.Drawing.Font("", 10)
        Select Case Me.TYPE
            Case SheetPile.LayoutSymmetric
                ' Symmetric layout, first pair: one piece from each outline branch on the base
                ' line, shifted to Tf + Height/2 and -Height/2 in x, each rotated about its own
                ' centre.
                SetSheetBaseCoord(True, Me.Primary, coordsX, coordsY, Me.Primary.Tf + Me.Primary.Height * 0.5, 0, angle, True)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, scale)
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, -Me.Primary.Height * 0.5, 0, angle, True)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, scale)

                Dim pointX As Double, pointY As Double
                ' The second pair sits FlangeWidth higher. The offset is turned about the origin
                ' beforehand so it follows the row's orientation; Height 110 gives an x offset of
                ' -10.
                pointX = -Me.Primary.Height / 11
                pointY = Me.Primary.FlangeWidth
                If angle <> 0 Then
                    GeometryHelpers.Rotate_Coordinates(pointX, pointY, 0, 0, angle)
                End If
                SetSheetBaseCoord(True, Me.Primary, coordsX, coordsY, pointX, pointY, angle, False)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, scale)

                ' Opposite x offset plus one Tf; Height 110 and Tf 5 give 15.
                pointX = Me.Primary.Height / 11 + Me.Primary.Tf
                pointY = Me.Primary.FlangeWidth
                If angle <> 0 Then
                    GeometryHelpers.Rotate_Coordinates(pointX, pointY, 0, 0, angle)
                End If
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, pointX, pointY, angle, True)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, scale)

            Case SheetPile.LayoutOffset
                ' Offset layout: one piece from each outline branch, shifted by +Tf and -Tf along
                ' x, both rotated about the origin.
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, Me.Primary.Tf, 0, angle, False)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, scale)
                SetSheetBaseCoord(True, Me.Primary, coordsX, coordsY, -Me.Primary.Tf, 0, angle, False)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, scale)

        End Select
    End Sub

    ''' <summary>
    ''' Same drawing as the scale overload, but the screen mapping comes from GraphSettings and the
    ''' symmetric pieces sit elsewhere: base pieces at x -Tf and 0, raised pieces at Height - Tf and
    ''' -Height.
    ''' </summary>
    Public Sub Draw(ByRef gr As System.Drawing.Graphics, ByRef originX As Integer, ByRef originY As Integer, ByRef fillColor As System.Drawing.Color, ByRef backColor As System.Drawing.Color, ByRef angleDeg As Double, ByRef settings As GraphDrawing2.GraphSettings)
        Dim path1 As New System.Drawing.Drawing2D.GraphicsPath
        Dim path2 As New System.Drawing.Drawing2D.GraphicsPath
        Dim coordsX() As Double, coordsY() As Double
        Dim sheetPen As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim fillBrush As New System.Drawing.SolidBrush(fillColor)
        Dim backBrush As New System.Drawing.SolidBrush(backColor)
        Dim angle As Double
        If angleDeg <> 0 Then
            angle = angleDeg * Math.PI / 180
        End If
        Dim labelFont As New System.Drawing.Font("", 10)
        Select Case Me.TYPE
            Case SheetPile.LayoutSymmetric
                ' Both base pieces rotate about their own centres; of the raised pieces, only the
                ' first rotates about the origin.
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, -Me.Primary.Tf, 0, angle, True)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, settings)
                SetSheetBaseCoord(True, Me.Primary, coordsX, coordsY, 0, 0, angle, True)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, settings)

                Dim pointX As Double, pointY As Double
                pointX = -Me.Primary.Tf + Me.Primary.Height
                pointY = Me.Primary.FlangeWidth
                If angle <> 0 Then
                    GeometryHelpers.Rotate_Coordinates(pointX, pointY, 0, 0, angle)
                End If
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, pointX, pointY, angle, False)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, settings)

                pointX = -Me.Primary.Height
                pointY = Me.Primary.FlangeWidth
                If angle <> 0 Then
                    GeometryHelpers.Rotate_Coordinates(pointX, pointY, 0, 0, angle)
                End If
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, pointX, pointY, angle, True)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, settings)

            Case SheetPile.LayoutOffset
                SetSheetBaseCoord(False, Me.Primary, coordsX, coordsY, Me.Primary.Tf, 0, angle, False)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, settings)
                SetSheetBaseCoord(True, Me.Primary, coordsX, coordsY, -Me.Primary.Tf, 0, angle, False)
                GenAndDrawSheetPath(gr, coordsX, coordsY, originX, originY, sheetPen, fillBrush, settings)

        End Select
    End Sub

    ''' <summary>
    ''' Converts the outline through the settings-based GenPointsF, which is left to size the point
    ''' array. It fills before outlining so the black border stays visible on top.
    ''' </summary>
    Private Sub GenAndDrawSheetPath(ByRef gr As System.Drawing.Graphics, ByRef coordsX() As Double, ByRef coordsY() As Double, ByRef originX As Integer, ByRef originY As Integer, ByRef outlinePen As System.Drawing.Pen, ByRef fillBrush As System.Drawing.SolidBrush, ByRef settings As GraphDrawing2.GraphSettings)
        Dim sheetPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim points() As System.Drawing.PointF
        SummaryTableBuilder.GenPointsF(points, coordsX, coordsY, originX, originY, settings)
        sheetPath.AddPolygon(points)
        sheetPath.CloseFigure()
        gr.FillPath(fillBrush, sheetPath)
        gr.DrawPath(outlinePen, sheetPath)
    End Sub

    ''' <summary>
    ''' Scale variant: the point array is sized here with the same upper bound as coordsX, one point
    ''' per vertex, before GenPointsF fills it.
    ''' </summary>
    Private Sub GenAndDrawSheetPath(ByRef gr As System.Drawing.Graphics, ByRef coordsX() As Double, ByRef coordsY() As Double, ByRef originX As Integer, ByRef originY As Integer, ByRef outlinePen As System.Drawing.Pen, ByRef fillBrush As System.Drawing.SolidBrush, ByRef scale As Double)
        Dim sheetPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim points(coordsX.GetUpperBound(0)) As System.Drawing.PointF
        SummaryTableBuilder.GenPointsF(points, coordsX, coordsY, originX, originY, scale)
        sheetPath.AddPolygon(points)
        sheetPath.CloseFigure()
        gr.FillPath(fillBrush, sheetPath)
        gr.DrawPath(outlinePen, sheetPath)
    End Sub

    ''' <summary>
    ''' Builds one piece's outline into coordsX/coordsY, replacing any previous arrays. SlypType
    ''' False takes the first branch and True the second, whose AZ and other outlines run toward the
    ''' opposite x direction. The outline is then shifted by (shiftX, shiftY) and rotated by angle,
    ''' either about the midpoint of its first and last vertices or about the origin.
    ''' </summary>
    Private Sub SetSheetBaseCoord(ByRef SlypType As Boolean, ByRef section As SheetPileTools.SheetPileSection, ByRef coordsX() As Double, ByRef coordsY() As Double, ByRef shiftX As Double, ByRef shiftY As Double, ByRef angle As Double, ByRef aboutCenter As Boolean)
        'coordinates on sketch's plane
        Dim stepY As Double
        Dim stepX As Double
        ' The Boolean is compared with 0, so False selects this branch.
        If SlypType = 0 Then
            Select Case section.Shape.ToUpper
                ' The HZ outline is the same four-point rectangle in both branches, with
                ' half-width Tf/11 and height FlangeWidth/11; Tf 11 and FlangeWidth 110 give
                ' corners at x ±1 and y 0 to 10.
                Case "HZ"
                    'HZ
                    stepY = section.FlangeWidth
                    ReDim coordsX(3), coordsY(3)
                    stepY = section.FlangeWidth / 11
                    stepX = section.Tf / 11
                    coordsX(0) = stepX
                    coordsX(1) = stepX
                    coordsX(2) = -stepX
                    coordsX(3) = -stepX
                    coordsY(0) = 0
                    coordsY(1) = stepY
                    coordsY(2) = stepY
                    coordsY(3) = 0

                ' The AZ outline has 12 vertices. Its x steps are Height/11, its vertical
                ' positions are multiples of Tf, and the slanted parts are offset by Tw or Tf
                ' times sin(Alpha), with Alpha in degrees; Height 110 gives stepX 10.
                Case "AZ"
                    'AZ
                    stepY = section.Height * Math.Cos((section.Alpha * Math.PI / 180)) / 15
                    stepX = section.Height / 11
                    ReDim coordsX(11), coordsY(11)

                    coordsX(0) = 0
                    coordsX(1) = 0
                    coordsX(2) = stepX
                    coordsX(3) = stepX
                    coordsX(4) = 0
                    coordsX(5) = 0
                    coordsX(6) = -section.Tf
                    coordsX(7) = coordsX(6)
                    ' Vertices 6 to 11 retrace the 0 to 5 path one Tf lower in x, giving the plate
                    ' its thickness.
                    coordsX(8) = coordsX(3) - section.Tf
                    coordsX(9) = coordsX(8)
                    coordsX(10) = coordsX(6)
                    coordsX(11) = coordsX(6)
                    coordsY(0) = 399 * section.Tf
                    coordsY(1) = 43 * section.Tf
                    coordsY(2) = coordsY(1) + stepX
                    ' coordsY(4) is set before coordsY(3) because 3 is derived from it.
                    coordsY(4) = section.FlangeWidth - 43 * section.Tf
                    coordsY(3) = coordsY(4) - stepX
                    coordsY(5) = section.FlangeWidth + 43 * section.Tf
                    coordsY(6) = coordsY(5)
                    coordsY(7) = coordsY(4) - section.Tw * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(8) = coordsY(3) - section.Tf * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(9) = coordsY(2) + section.Tf * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(10) = coordsY(1) + section.Tw * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(11) = coordsY(0)

                ' Any other shape gets an eight-point outline, and stepY spreads the flange width
                ' left after the projected height Height·cos(Alpha) over 11 parts. FlangeWidth
                ' 600, Height 440 and Alpha 60 give (600 - 220)/11 ≈ 34.5.
                Case Else
                    'Прочие
                    ReDim coordsX(7), coordsY(7)
                    stepY = (section.FlangeWidth - section.Height * Math.Cos((section.Alpha * Math.PI / 180))) / 11
                    stepX = section.Height / 11
                    coordsX(0) = stepX
                    coordsX(1) = stepX
                    coordsX(2) = -stepX + section.Tf
                    coordsX(3) = coordsX(2)
                    coordsX(4) = -stepX
                    coordsX(5) = -stepX
                    ' The return path, vertices 4 to 7, is offset by Tf in x from the outgoing
                    ' path 0 to 3, and its y values are nudged by Tf/11 in the opposite sense.
                    coordsX(6) = stepX - section.Tf
                    coordsX(7) = coordsX(6)
                    coordsY(0) = 0
                    coordsY(1) = stepY + section.Tf / 11
                    coordsY(2) = section.FlangeWidth - stepY + section.Tf / 11
                    coordsY(3) = section.FlangeWidth
                    coordsY(4) = section.FlangeWidth
                    coordsY(5) = section.FlangeWidth - stepY - section.Tf / 11
                    coordsY(6) = stepY - section.Tf / 11
                    coordsY(7) = 0

            End Select
        Else
            Select Case section.Shape.ToUpper
                Case "HZ"
                    'HZ
                    stepY = section.FlangeWidth
                    ReDim coordsX(3), coordsY(3)
                    stepY = section.FlangeWidth / 11
                    stepX = section.Tf / 11
                    coordsX(0) = stepX
                    coordsX(1) = stepX
                    coordsX(2) = -stepX
                    coordsX(3) = -stepX
                    coordsY(0) = 0
                    coordsY(1) = stepY
                    coordsY(2) = stepY
                    coordsY(3) = 0

                Case "AZ"
                    'AZ
                    stepY = section.Height * Math.Cos((section.Alpha * Math.PI / 180)) / 15
                    stepX = section.Height / 11
                    ReDim coordsX(11), coordsY(11)
                    coordsX(0) = 0
                    coordsX(1) = 0
                    coordsX(2) = -stepX
                    coordsX(3) = -stepX
                    coordsX(4) = 0
                    coordsX(5) = 0
                    coordsX(6) = section.Tf
                    coordsX(7) = coordsX(6)
                    coordsX(8) = coordsX(3) + section.Tf
                    coordsX(9) = coordsX(8)
                    coordsX(10) = coordsX(6)
                    coordsX(11) = coordsX(6)
                    ' In this branch the first and last vertices start at -43·Tf, not at the
                    ' 399·Tf used in the first branch.
                    coordsY(0) = -section.Tf * 43
                    coordsY(1) = 43 * section.Tf
                    coordsY(2) = coordsY(1) + stepX
                    coordsY(4) = section.FlangeWidth - 43 * section.Tf
                    coordsY(3) = coordsY(4) - stepX
                    coordsY(5) = section.FlangeWidth + section.Tf * 43
                    coordsY(6) = coordsY(5)
                    coordsY(7) = coordsY(4) - section.Tw * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(8) = coordsY(3) - section.Tf * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(9) = coordsY(2) + section.Tf * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(10) = coordsY(1) + section.Tw * Math.Sin((section.Alpha * Math.PI / 180))
                    coordsY(11) = coordsY(0)

                Case Else
                    'Прочие
                    ReDim coordsX(7), coordsY(7)
                    stepY = (section.FlangeWidth - section.Height * Math.Cos((section.Alpha * Math.PI / 180))) / 11
                    stepX = section.Height / 11
                    ' Vertices 0 and 1 sit one Tf inside -stepX, and the path ends back at -stepX,
                    ' on the side opposite to the first branch's start.
                    coordsX(0) = -stepX + section.Tf
                    coordsX(1) = coordsX(0)
                    coordsX(2) = stepX
                    coordsX(3) = coordsX(2)
                    coordsX(4) = coordsX(3) - section.Tf
                    coordsX(5) = coordsX(4)
                    coordsX(6) = -stepX
                    coordsX(7) = coordsX(6)
                    coordsY(0) = 0
                    coordsY(1) = stepY - section.Tf / 11
                    coordsY(2) = section.FlangeWidth - stepY - section.Tf / 11
                    coordsY(3) = section.FlangeWidth
                    coordsY(4) = section.FlangeWidth
                    coordsY(5) = section.FlangeWidth - stepY + section.Tf / 11
                    coordsY(6) = stepY + section.Tf / 11
                    coordsY(7) = 0

            End Select
        End If

        'Transfer coord
        If shiftX <> 0 Then
            ' Shifting happens before rotation, so with aboutCenter False the shift itself is also
            ' turned about the origin.
            For i As Integer = 0 To coordsX.GetUpperBound(0)
                coordsX(i) += shiftX
            Next
        End If
        If shiftY <> 0 Then
            For i As Integer = 0 To coordsY.GetUpperBound(0)
                coordsY(i) += shiftY
            Next
        End If
        'Rotate about point
        If angle <> 0 Then
            If aboutCenter Then
                ' The centre is taken after the shift; for the HZ rectangle with stepX 1 and
                ' shiftX 5, vertices (6, 0) and (4, 0) give a centre of (5, 0).
                Dim centerX As Double = 0.5 * (coordsX(0) + coordsX(coordsX.GetUpperBound(0)))
                Dim centerY As Double = 0.5 * (coordsY(0) + coordsY(coordsY.GetUpperBound(0)))
                GeometryHelpers.Rotate_CoordinatesMult(coordsX, coordsY, centerX, centerY, angle)
            Else
                GeometryHelpers.Rotate_CoordinatesMult(coordsX, coordsY, 0, 0, angle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the caller's reference with a new instance carrying both sections and TYPE; the
    ''' object the caller held before is not modified.
    ''' </summary>
    Public Sub Copy(ByRef C As SheetPile)
        C = New SheetPile
        C.Secondary = Me.Secondary
        C.Primary = Me.Primary
        C.TYPE = Me.TYPE
    End Sub

    'TO STRING
    Public Function ToString(ByRef separator As String, ByRef factor As Double) As String
        ' Emits TYPE and the "<@>" marker, then appends Secondary and Primary through
        ' SheetPileToString using the given separator.
        ToString = Me.TYPE & "<@>"
        SheetPileTools.SheetPileToString(ToString, Me.Secondary, separator)
        SheetPileTools.SheetPileToString(ToString, Me.Primary, separator)
    End Function
    Public Sub FromString(ByRef text As String, ByRef separator As String, ByRef position As Integer, ByRef factor As Double)
        ' Reads TYPE up to a carriage return, then Secondary and Primary in that order; each
        ' reader returns the advanced position for the next one.
        Me.TYPE = UnitConversions.GetTextToCharNew(text, position, ChrW(13))
        position = SheetPileTools.StringToSheetPile(text, position, Me.Secondary, separator, factor)
        position = SheetPileTools.StringToSheetPile(text, position, Me.Primary, separator, factor)
    End Sub


    ''' <summary>
    ''' Converts both sections with the same converter and rounding flag; TYPE is left as is.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        UnitConversions.ModifyUnits_SheetPile(Me.Secondary, U, DoRound)
        UnitConversions.ModifyUnits_SheetPile(Me.Primary, U, DoRound)
    End Sub


    ''' <summary>
    ''' Chooses SheetPile.dat for the symmetric layout and SheetPileLR.dat for the offset layout.
    ''' Any other layout leaves the path empty, so nothing is read and the result is False.
    ''' </summary>
    Public Function ReadFromDatabase(ByRef designation As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef layout As Integer) As Boolean
        Dim Поток As String
        Select Case layout
            Case SheetPile.LayoutSymmetric
                Поток = UnitConversions.ProjectFolder & "\Widely_Used\SheetPile.dat"
            Case SheetPile.LayoutOffset
                Поток = UnitConversions.ProjectFolder & "\Widely_Used\SheetPileLR.dat"
        End Select
        If Поток <> "" Then
            ReadFromDatabase = ReadFromDatabase(designation, project, Поток)
        End If
    End Function
    ''' <summary>
    ''' Skips the header line and loads the first row whose text begins with designation, so a
    ''' shorter designation also matches longer ones and row order decides. Returns True only when a
    ''' row is loaded; otherwise it returns False and both sections stay unchanged.
    ''' </summary>
    Public Function ReadFromDatabase(ByRef designation As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef fileName As String) As Boolean
        Dim Stack_pile_file_number As Integer = 875
        ' File number 875 is also used by PopulateList; closing it first releases any handle left
        ' open under that number.
        FileClose(Stack_pile_file_number)
        FileOpen(Stack_pile_file_number, fileName, OpenMode.Input)
        LineInput(Stack_pile_file_number)
        Do Until EOF(Stack_pile_file_number)
            Dim Stack_pile_input As String = LineInput(Stack_pile_file_number)
            If Stack_pile_input.StartsWith(designation) Then
                Dim Stack_pile_input_Array() As String = Stack_pile_input.Split(ChrW(9))
                Me.Secondary.Designation = Stack_pile_input_Array(0)
                Me.Secondary.Manufacturer = Stack_pile_input_Array(1)
                Me.Secondary.Country = Stack_pile_input_Array(2)
                Me.Secondary.Shape = Stack_pile_input_Array(3)
                ' The shape column sets the layout: HZ gives offset, AZ gives symmetric, and any
                ' other shape keeps the current TYPE.
                If Me.Secondary.Shape.ToUpper = "HZ" Then Me.TYPE = SheetPile.LayoutOffset
                If Me.Secondary.Shape.ToUpper = "AZ" Then Me.TYPE = SheetPile.LayoutSymmetric
                Me.Secondary.Interlock = Stack_pile_input_Array(4)
                Me.Secondary.HotRolled = Stack_pile_input_Array(5)
                ' Column 6 holds the row's unit system as a 1-based index into MaterialTable.
                Dim Units As Integer = Stack_pile_input_Array(6)
                ' Primary takes Secondary's descriptive columns 0 to 5 at this point, so this line
                ' must stay after them and before Primary's own dimension columns 7 to 15.
                Me.Primary = Me.Secondary
                Me.Primary.Area = Stack_pile_input_Array(7)
                Me.Primary.FlangeWidth = Stack_pile_input_Array(8)
                Me.Primary.Height = Stack_pile_input_Array(10)
                Me.Primary.Tf = Stack_pile_input_Array(11)
                Me.Primary.Tw = Stack_pile_input_Array(12)
                Me.Primary.Ixx = Stack_pile_input_Array(13)
                Me.Primary.Sxx = Stack_pile_input_Array(14)
                Me.Primary.Alpha = Stack_pile_input_Array(15)
                ' Secondary's own values come from columns 16, 17, 14, 68 and 70, so a matching
                ' row needs at least 71 tab-separated fields or indexing throws.
                Me.Secondary.FlangeWidth = Stack_pile_input_Array(16)
                Me.Secondary.Height = Stack_pile_input_Array(17)
                Me.Secondary.Area = Stack_pile_input_Array(14)
                Me.Secondary.Ixx = Stack_pile_input_Array(68)
                Me.Secondary.Sxx = Stack_pile_input_Array(70)

                ' For a row in system 2 loaded into a project using system 1, this builds a
                ' converter from MaterialTable(1) to MaterialTable(0) and converts both sections
                ' with rounding.
                If project.UnitSystem <> Units Then
                    Dim U = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(Units - 1), UnitConversions.MaterialTable(project.UnitSystem - 1))
                    ModifyUnits(U, True)
                End If

                ReadFromDatabase = True
                Exit Do
            End If
        Loop
        FileClose(Stack_pile_file_number)
    End Function

    ''' <summary>
    ''' Uses the same file choice as ReadFromDatabase; an unrecognised layout leaves the list
    ''' untouched.
    ''' </summary>
    Public Sub PopulateList(ByRef list As Object, ByRef clearFirst As Boolean, ByRef layout As Integer)
        Dim ПОТОК As String
        Select Case layout
            Case SheetPile.LayoutSymmetric
                ПОТОК = UnitConversions.ProjectFolder & "\Widely_Used\SheetPile.dat"
            Case SheetPile.LayoutOffset
                ПОТОК = UnitConversions.ProjectFolder & "\Widely_Used\SheetPileLR.dat"
        End Select
        If ПОТОК <> "" Then
            PopulateList(list, clearFirst, ПОТОК)
        End If
    End Sub
    ''' <summary>
    ''' list is late-bound and needs an Items collection with Clear and Add. The header line is
    ''' skipped, and the list is cleared only after the file has opened. Each row adds its first
    ''' tab-separated column, and rows where that column is empty, including blank lines, are
    ''' skipped.
    ''' </summary>
    Public Sub PopulateList(ByRef list As Object, ByVal clearFirst As Boolean, ByRef fileName As String)
        Dim Stack_pile_file_number As Integer = 875
        FileClose(Stack_pile_file_number)
        FileOpen(Stack_pile_file_number, fileName, OpenMode.Input)
        LineInput(Stack_pile_file_number)
        If clearFirst Then list.Items.Clear()

        Do Until EOF(Stack_pile_file_number)
            Dim Stack_pile_input As String = LineInput(Stack_pile_file_number)
            Dim Stack_pile_input_Array() As String = Stack_pile_input.Split(ChrW(9))
            If Stack_pile_input_Array(0) <> "" Then list.Items.Add(Stack_pile_input_Array(0))
        Loop
        FileClose(Stack_pile_file_number)
    End Sub

    ''' <summary>
    ''' Writes a GENNAME element with an ID attribute and the children TYPE, NSZ for Secondary and
    ''' SHEET for Primary; ReadXML expects exactly these names.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString("ID", ID)
        w.WriteElementString("TYPE", Me.TYPE)
        SheetPileTools.WriteSheetPileToXML(w, Me.Secondary, "NSZ", "Rectangle")
        SheetPileTools.WriteSheetPileToXML(w, Me.Primary, "SHEET", "Rectangle")
        w.WriteEndElement()
    End Sub
    Public Sub ReadXML(ByRef node As Xml.XmlNode)
        ' Children are matched by local name, so their order does not matter, unknown elements are
        ' ignored, and missing ones leave current values in place.
        For Each child As Xml.XmlNode In node.ChildNodes
            Select Case child.LocalName
                Case "TYPE"
                    Me.TYPE = child.InnerText
                Case "NSZ"
                    SheetPileTools.ReadSheetPileXML(child, Me.Secondary)
                Case "SHEET"
                    SheetPileTools.ReadSheetPileXML(child, Me.Primary)
            End Select
        Next
    End Sub
End Class
End Module
