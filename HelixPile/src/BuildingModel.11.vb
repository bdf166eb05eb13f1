Imports System.Xml

Partial Friend Module BuildingModel


    Partial Public Class Column


        ''' <summary>
        ''' Fills the column from the child elements of its XML node. Plain values convert from
        ''' InnerText, per-stage arrays go through XmlStore, and section and material go through
        ''' their own readers. Unknown names are skipped, and missing ones leave fields as they
        ''' were, so an array absent from the XML keeps its old length.
        ''' </summary>
        Public Sub ReadToXML(ByRef MyList As System.Xml.XmlNodeList)
            For Each xmlSingleNode As XmlNode In MyList

                Select Case xmlSingleNode.LocalName
                    Case "Name"
                        Me.Name = (xmlSingleNode.InnerText)
                    Case "Xt"
                        TopX = xmlSingleNode.InnerText
                    Case "Yt"
                        TopY = xmlSingleNode.InnerText
                    Case "Zt"
                        TopZ = xmlSingleNode.InnerText
                    Case "Xb"
                        BottomX = xmlSingleNode.InnerText
                    Case "Yb"
                        BottomY = xmlSingleNode.InnerText
                    Case "Zb"
                        BottomZ = xmlSingleNode.InnerText
                    Case "MAT"
                        ReadStructuralMaterialXML(Material, xmlSingleNode)
                    Case "Pt"
                        XmlStore.ReadDoubleArrayFromXML(xmlSingleNode, TopPoints)
                    Case "Pb"
                        XmlStore.ReadDoubleArrayFromXML(xmlSingleNode, BottomPoints)
                    Case "SEC"
                        Building.ReadSectionToXML(xmlSingleNode, Me.SEC)
                    Case "W"
                        Weight = xmlSingleNode.InnerText
                    Case "IsActive"
                        XmlStore.ReadBooleanArrayFromXML(xmlSingleNode, IsActive)
                    Case "MyColor"
                        ' The color is stored as a signed ARGB integer, the same form ToString
                        ' writes with ToArgb.
                        MyColor = Color.FromArgb(xmlSingleNode.InnerText)
                    Case "IsSupportedOnCol"
                        XmlStore.ReadBooleanArrayFromXML(xmlSingleNode, IsSupportedOnCol)
                    Case "IsSupportingCol"
                        XmlStore.ReadBooleanArrayFromXML(xmlSingleNode, IsSupportingCol)

                    Case "Bot_ColIndexI"
                        Bot_ColIndexI = xmlSingleNode.InnerText
                    Case "Top_ColIndexI"
                        Top_ColIndexI = xmlSingleNode.InnerText
                    Case "Bot_ColIndexK"
                        Bot_ColIndexK = xmlSingleNode.InnerText
                    Case "Bot_ColIndexJ"
                        Bot_ColIndexJ = xmlSingleNode.InnerText
                    Case "Top_ColIndexJ"
                        Top_ColIndexJ = xmlSingleNode.InnerText
                    Case "Top_ColIndexK"
                        Top_ColIndexK = xmlSingleNode.InnerText
                    Case "IsSupportedOnFooting"
                        XmlStore.ReadBooleanArrayFromXML(xmlSingleNode, IsSupportedOnFooting)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Resizes the six per-stage arrays to upper bound N (N + 1 stages) and keeps existing
        ''' entries; new slots get False or 0. Drawing, Copy and the text format all index these
        ''' arrays by stage, so they must stay the same length.
        ''' </summary>
        Public Sub Redim_ForStages(ByRef N As Integer)
            ReDim Preserve Me.IsActive(N)
            ReDim Preserve Me.BottomPoints(N)
            ReDim Preserve Me.TopPoints(N)
            ReDim Preserve Me.IsSupportingCol(N)
            ReDim Preserve Me.IsSupportedOnFooting(N)
            ReDim Preserve Me.IsSupportedOnCol(N)


        End Sub
        ''' <summary>
        ''' Draws the column at stage i as a filled rectangle in a side view, with X on the
        ''' horizontal axis and Z on the vertical axis. Inactive columns are skipped.
        ''' </summary>
        Public Sub Draw_Column2D(ByRef i As Integer, ByRef V As GraphDrawing2.GraphSettings, ByRef G As Graphics,
                                 ByRef Scale_X2Pixel As Double, ByRef Scale_Y2Pixel As Double,
                                 ByRef IniX As Integer, ByRef IniY As Integer, ByRef DrawCurrentOnly As Boolean)


            'Διαστασεις σε pixels
            Dim Ypigmaios As Integer
            Dim Xpigmaio As Integer
            Dim DX As Integer
            Dim DY As Integer

            If Not Me.IsActive(i) Then Exit Sub
            ' With DrawCurrentOnly, the column is drawn only when it lies wholly inside the
            ' vertical window (TopZ <= Ymax and BottomZ >= Ymin). A column crossing either edge is
            ' not drawn.
            If DrawCurrentOnly Then
                If Not (Me.TopZ > V.Ymax Or Me.BottomZ < V.Ymin) Then

                Else : Exit Sub
                End If
            End If


            'Χρωμα περιθωριου λαμακκου
            Dim MyPen As New Pen(Color.Black)
            MyPen.Width = 0
            'Χρωμα λαμακκου
            Dim FillColor As New SolidBrush(Color.LightGray)
            Dim DimX As Double
            Dim H As Double
            ' The drawn width is the section radius for circular sections and CentroidX otherwise.
            If Me.SEC.IsCircular Then
                DimX = Me.SEC.Radius
            Else
                DimX = Me.SEC.CentroidX
            End If

            If DrawCurrentOnly Then
                If Not (Me.TopZ > V.Ymax Or Me.BottomZ < V.Ymin) Then

                Else : Exit Sub
                End If
            End If
            H = Me.TopZ - Me.BottomZ

            ' The rectangle is centred on TopX and hangs down from TopZ, since screen Y grows
            ' downward. For example, TopX 5, DimX 0.4, Xmin 0, scale 10 and IniX 20 give a left
            ' edge of 20 + 4.8 * 10 = 68 and a width of 4 pixels. Results are rounded to Integer.
            Xpigmaio = IniX + ((Me.TopX - DimX / 2 - V.Xmin)) * Scale_X2Pixel
            Ypigmaios = IniY + (V.Ymax - Me.TopZ) * Scale_Y2Pixel
            DX = DimX * Scale_X2Pixel
            DY = H * Scale_Y2Pixel
            G.FillRectangle(FillColor, Xpigmaio, Ypigmaios, DX, DY)
            G.DrawRectangle(MyPen, Xpigmaio, Ypigmaios, DX, DY)
        End Sub
        ''' <summary>
        ''' Draws like Draw_Column2D, except that the top point is first passed to
        ''' TransformCoordinatesXref with Xref, Yref and sinx, and the returned X sets the
        ''' horizontal position. Z and the vertical window test are unchanged.
        ''' </summary>
        Public Sub Draw_Column2D_RotatedAxis(ByRef i As Integer, ByRef V As GraphDrawing2.GraphSettings, ByRef G As Graphics,
                                 ByRef Scale_X2Pixel As Double, ByRef Scale_Y2Pixel As Double,
                                 ByRef IniX As Integer, ByRef IniY As Integer, ByRef DrawCurrentOnly As Boolean,
                                              ByRef sinx As Double, ByRef Xref As Double, ByRef Yref As Double)


            'Διαστασεις σε pixels
            Dim Ypigmaios As Integer
            Dim Xpigmaio As Integer
            Dim DX As Integer
            Dim DY As Integer

            If Not Me.IsActive(i) Then Exit Sub
            If DrawCurrentOnly Then
                If Not (Me.TopZ > V.Ymax Or Me.BottomZ < V.Ymin) Then

                Else : Exit Sub
                End If
            End If


            'Χρωμα περιθωριου λαμακκου
            Dim MyPen As New Pen(Color.Black)
            MyPen.Width = 0
            'Χρωμα λαμακκου
            Dim FillColor As New SolidBrush(Color.LightGray)
            Dim DimX As Double
            Dim H As Double
            If Me.SEC.IsCircular Then
                DimX = Me.SEC.Radius
            Else
                DimX = Me.SEC.CentroidX
            End If

            If DrawCurrentOnly Then
                If Not (Me.TopZ > V.Ymax Or Me.BottomZ < V.Ymin) Then

                Else : Exit Sub
                End If
            End If
            H = Me.TopZ - Me.BottomZ

            ' One-element arrays are used because TransformCoordinatesXref works on arrays. With
            ' sinx = 0 the point is used as it is.
            Dim TEmpX(0) As Double
            Dim TempY(0) As Double
            TEmpX(0) = Me.TopX
            TempY(0) = Me.TopY
            If sinx <> 0 Then
                TransformCoordinatesXref(TEmpX, TempY, Xref, Yref, sinx, False)
            End If
            Xpigmaio = IniX + ((TEmpX(0) - DimX / 2 - V.Xmin)) * Scale_X2Pixel
            Ypigmaios = IniY + (V.Ymax - Me.TopZ) * Scale_Y2Pixel
            DX = DimX * Scale_X2Pixel
            DY = H * Scale_Y2Pixel
            G.FillRectangle(FillColor, Xpigmaio, Ypigmaios, DX, DY)
            G.DrawRectangle(MyPen, Xpigmaio, Ypigmaios, DX, DY)
        End Sub
        ''' <summary>
        ''' Copies this column into B2, not the other way round. The per-stage arrays are
        ''' reallocated to the upper bound of IsActive and filled element by element. B2 therefore
        ''' gets its own arrays, and every per-stage array of this column must be at least that
        ''' long.
        ''' </summary>
        Public Sub Copy(ByRef B2 As Column)
            Dim uPB As Integer = Me.IsActive.GetUpperBound(0)
            Dim i As Integer
            B2.Bot_ColIndexI = Me.Bot_ColIndexI
            B2.Bot_ColIndexJ = Me.Bot_ColIndexJ
            B2.Bot_ColIndexK = Me.Bot_ColIndexK

            B2.Material = Me.Material
            B2.MyColor = Color.AliceBlue
            B2.MyColor = Me.MyColor
            B2.Name = Me.Name
            B2.SEC = Me.SEC
            B2.Top_ColIndexI = Me.Top_ColIndexI
            B2.Top_ColIndexJ = Me.Top_ColIndexJ
            B2.Top_ColIndexK = Me.Top_ColIndexK
            B2.Weight = Me.Weight
            B2.BottomX = Me.BottomX
            B2.TopX = Me.TopX
            B2.BottomY = Me.BottomY
            B2.TopY = Me.TopY
            B2.BottomZ = Me.BottomZ
            B2.TopZ = Me.TopZ
            ReDim B2.IsActive(uPB)
            ReDim B2.BottomPoints(uPB)
            ReDim B2.TopPoints(uPB)
            ReDim B2.IsSupportedOnCol(uPB)
            ReDim B2.IsSupportedOnFooting(uPB)

            ReDim B2.IsSupportingCol(uPB)
            For i = 0 To uPB
                B2.IsActive(i) = Me.IsActive(i)
                B2.IsSupportedOnCol(i) = Me.IsSupportedOnCol(i)
                B2.IsSupportedOnFooting(i) = Me.IsSupportedOnFooting(i)
                B2.IsSupportingCol(i) = Me.IsSupportingCol(i)
                B2.BottomPoints(i) = Me.BottomPoints(i)
                B2.TopPoints(i) = Me.TopPoints(i)
            Next i
        End Sub

        ''' <summary>
        ''' Appends a text record to str in this order: name (NoName if empty), stage upper bound,
        ''' bottom and top index triples, weight and end coordinates, ARGB color, section, material,
        ''' the stage upper bound again, then one line per stage. String_ToBuildingColumn reads the
        ''' same fields in the same order, so both must change together. Numbers are written using
        ''' the current culture.
        ''' </summary>
        Public Sub ToString(ByRef str As String, ByRef d As String, ByRef DefaultSeismicCoeff As Double)
            Dim uPB As Integer = Me.IsActive.GetUpperBound(0)
            Dim MyName As String = Me.Name
            If MyName = "" Then MyName = "NoName"
            str = str & MyName & vbNewLine
            str = str & uPB & vbNewLine
            str = str &
            Me.Bot_ColIndexI & d & Me.Bot_ColIndexJ & d & Me.Bot_ColIndexK & vbNewLine
            str = str & Me.Top_ColIndexI & d & Me.Top_ColIndexJ & d & Me.Top_ColIndexK & vbNewLine
            str = str & Me.Weight & d & Me.BottomX & d & Me.BottomY & d & Me.BottomZ & d & Me.TopX & d & Me.TopY & d & Me.TopZ & vbNewLine

            str = str & Me.MyColor.ToArgb & vbNewLine
            Section_ToString(Me.SEC, str, d)
            Dim st$ = Material_ToString(Me.Material, d, DefaultSeismicCoeff)
            str = str & st

            'Ενεργοι
            'Επιτρεπεται να σταθουν
            'Επιτρεπεται να σταθουν σε πεδιλα
            'Επιτρεπεται να σταθουν πυλωνα
            str = str & uPB & vbNewLine
            Dim i As Integer
            For i = 0 To uPB

                str = str & Me.IsActive(i) & d
                str = str & Me.IsSupportedOnCol(i) & d
                str = str & Me.IsSupportedOnFooting(i) & d
                str = str & Me.IsSupportingCol(i) & d


                str = str & Me.BottomPoints(i) & d
                str = str & Me.TopPoints(i) & vbNewLine
            Next i

        End Sub
        ''' <summary>
        ''' Parses one column record starting at Pos and leaves Pos just past it, so the caller can
        ''' read the next record. Fields on a line are separated by d, which must be one character
        ''' because Pos advances by length + 1. A line ends at a | character, and Pos then skips two
        ''' characters.
        ''' </summary>
        Public Sub String_ToBuildingColumn(ByRef str As String, ByRef Pos As Integer, ByRef d As String, ByRef DefaultSeismicCoeff As Double)
            Dim p2 As Integer
            Dim tempStr As String

            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Name = tempStr
            Pos = Pos + tempStr.Length + 2

            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Dim uPB As Integer = CInt(tempStr)
            Pos = Pos + tempStr.Length + 2
            ' The arrays are sized from this first count before any per-stage data is read.
            Me.Redim_ForStages(uPB)

            ' Example with d = ";" and the text "3;4;5|" followed by one more character, Pos
            ' starting at 3: reading 3 moves Pos by 2, reading 4 moves it by 2 again, and the |
            ' search yields 5, after which Pos moves past 5 and the two-character line end.
            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Bot_ColIndexI = CInt(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Bot_ColIndexJ = CInt(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Bot_ColIndexK = CInt(tempStr)
            Pos = Pos + tempStr.Length + 2


            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Top_ColIndexI = CInt(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Top_ColIndexJ = CInt(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Top_ColIndexK = CInt(tempStr)
            Pos = Pos + tempStr.Length + 2


            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.Weight = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.BottomX = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 1


            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.BottomY = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.BottomZ = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 1


            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.TopX = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf(d, Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.TopY = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 1

            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Me.TopZ = CDbl(tempStr)
            Pos = Pos + tempStr.Length + 2

            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Dim Icol As Integer = CInt(tempStr)
            Me.MyColor = Color.FromArgb(Icol)
            Pos = Pos + tempStr.Length + 2
            ' Section and material text follow the color line. Pos is passed on so each reader
            ' continues where the previous one stopped.
            String_ToBuildingSection(Me.SEC, str, Pos, d)
            String_ToMaterial(Me.Material, str, Pos, d, DefaultSeismicCoeff)
            p2 = str.IndexOf("|", Pos)
            tempStr = str.Substring(Pos, p2 - Pos)
            Dim NofStages As Integer = CInt(tempStr)
            Pos = Pos + tempStr.Length + 2
            ' A negative count stops here, leaving the arrays at the size set by the first count
            ' and the per-stage values unread.
            If NofStages < 0 Then Exit Sub
            Me.Redim_ForStages(NofStages)

            Dim i As Integer
            ' Each stage line holds four Booleans and two Doubles, in the order ToString writes
            ' them. CBool accepts the True and False text that concatenation produces.
            For i = 0 To NofStages
                p2 = str.IndexOf(d, Pos)
                tempStr = str.Substring(Pos, p2 - Pos)
                Me.IsActive(i) = CBool(tempStr)
                Pos = Pos + tempStr.Length + 1

                p2 = str.IndexOf(d, Pos)
                tempStr = str.Substring(Pos, p2 - Pos)
                Me.IsSupportedOnCol(i) = CBool(tempStr)
                Pos = Pos + tempStr.Length + 1

                p2 = str.IndexOf(d, Pos)
                tempStr = str.Substring(Pos, p2 - Pos)
                Me.IsSupportedOnFooting(i) = CBool(tempStr)
                Pos = Pos + tempStr.Length + 1

                p2 = str.IndexOf(d, Pos)
                tempStr = str.Substring(Pos, p2 - Pos)
                Me.IsSupportingCol(i) = CBool(tempStr)
                Pos = Pos + tempStr.Length + 1


                p2 = str.IndexOf(d, Pos)
                tempStr = str.Substring(Pos, p2 - Pos)
                Me.BottomPoints(i) = CDbl(tempStr)
                Pos = Pos + tempStr.Length + 1

                p2 = str.IndexOf("|", Pos)
                tempStr = str.Substring(Pos, p2 - Pos)
                Me.TopPoints(i) = CDbl(tempStr)
                Pos = Pos + tempStr.Length + 2


            Next i

        End Sub
    End Class

End Module
