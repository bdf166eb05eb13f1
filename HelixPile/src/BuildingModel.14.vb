Partial Module BuildingModel

    Partial Public Class Wall2
        ''' <summary>
        ''' Interior, Exterior and Boundary equal the IsLocationType values that Create_RectBuilding
        ''' assigns to interior, exterior and basement walls.
        ''' </summary>
        Public Const Interior As Integer = 0
        Public Const Exterior As Integer = 1
        Public Const Boundary As Integer = 2
        Public Const Left As Integer = 1
        Public Const ModeDouble As Integer = 2
        Public Const StateZero As Integer = 0
        Public Const Bottom As Integer = 1
        ''' <summary>
        ''' Rebuilds b2 as a new Wall2 and copies into it the scalar fields, the material and the
        ''' per-stage IsActive flags from b1. b1 must not be Nothing, because only the bound lookup
        ''' is guarded. If that lookup throws, NST becomes -1 and b2 ends with IsActive set to
        ''' Nothing rather than an empty array.
        ''' </summary>
        Public Sub Copy(ByRef b1 As Wall2, ByRef b2 As Wall2)
            b2 = New Wall2
            Dim NST As Integer
            Try
                NST = b1.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Catch ex As Exception
                NST = -1
            End Try
            b2.DENS = b1.DENS
            b2.Height = b1.Height
            b2.LoadBearingType = b1.LoadBearingType
            b2.IsLocationType = b1.IsLocationType
            b2.Load_I = b1.Load_I
            b2.Load_Index = b1.Load_Index
            b2.Load_J = b1.Load_J
            b2.Load_K = b1.Load_K
            b2.LoadsType = b1.LoadsType
            b2.Material = b1.Material
            ' Material is first assigned from b1, and is then handed, together with b1's material,
            ' to MaterialRoutines.Copy_Material. b2 ends with whatever that routine leaves in its
            ' second argument.
            MaterialRoutines.Copy_Material(b1.Material, b2.Material)
            b2.MyColor = System.Drawing.Color.AliceBlue
            b2.MyColor = b1.MyColor
            b2.PERcentOpen = b1.PERcentOpen
            b2.Thickness = b1.Thickness
            b2.Type = b1.Type
            b2.USE_MAT = b1.USE_MAT
            b2.Weight = b1.Weight
            b2.StartX = b1.StartX
            b2.EndX = b1.EndX
            b2.StartY = b1.StartY
            b2.EndY = b1.EndY
            b2.BaseElevation = b1.BaseElevation
            b2.MatCritIndex = b1.MatCritIndex
            b2.eCrit = b1.eCrit

            ' Entries are copied only from the lower bound read from BinaryResources up to NST.
            ' The array is sized to NST, so any index below that bound keeps its default False.
            If NST >= BinaryResources.GetInt(1) Then
                ReDim b2.IsActive(NST)
                For i = BinaryResources.GetInt(1) To NST
                    b2.IsActive(i) = b1.IsActive(i)
                Next
            Else
                b2.IsActive = Nothing
            End If

        End Sub
        ''' <summary>
        ''' Stamps this template's shared properties onto another wall: thickness, type, material,
        ''' density, colour, eCrit and MatCritIndex. The wall's geometry, load links,
        ''' LoadBearingType and stage flags are left untouched. Create_RectBuilding calls this on
        ''' the BasementWall, ExteriorWall and InteriorWall templates for each generated wall.
        ''' Passing apply = False makes the call do nothing.
        ''' </summary>
        Public Sub CopyBuildingWallParameters(ByRef wall As Wall2, ByRef apply As Boolean)
            If apply Then
                wall.Thickness = Me.Thickness
                wall.Type = Me.Type
                wall.Material = Me.Material
                wall.DENS = Me.DENS
                wall.MyColor = Me.MyColor
                wall.MatCritIndex = Me.MatCritIndex
                wall.eCrit = Me.eCrit
            End If
        End Sub
        ''' <summary>
        ''' Draws the wall in plan as a four-cornered band around its centre line, widened on both
        ''' sides in proportion to Thickness. The band is converted to screen pixels with sx, sy and
        ''' SCALE. When the clamped stage is active, it is filled with MyColor and outlined in solid
        ''' black; otherwise it is only outlined, dashed and gray.
        ''' </summary>
        Public Sub DrawPlan(ByRef dl As Drawing.Graphics, ByRef NSTRY As Integer, ByRef bd As GraphDrawing2.GraphSettings, ByRef sx As Integer, ByRef sy As Integer, ByRef SCALE As Double, ByRef ul As ProjectInfoHelper.ProjectInfo2, ByRef zratio As Double)
            Dim px(BinaryResources.GetInt(15) - 1), py(BinaryResources.GetInt(15) - 1), WID As Double
            ' Both end points must lie inside bd's X and Y range. If any single coordinate falls
            ' outside, nothing is drawn at all.
            If StartX < bd.Xmin Then Exit Sub
            If StartX > bd.Xmax Then Exit Sub
            If EndX < bd.Xmin Then Exit Sub
            If EndX > bd.Xmax Then Exit Sub
            If StartY > bd.Ymax Then Exit Sub
            If StartY < bd.Ymin Then Exit Sub
            If EndY > bd.Ymax Then Exit Sub
            If EndY < bd.Ymin Then Exit Sub
            px(BinaryResources.GetInt(1)) = StartX : px(BinaryResources.GetInt(0)) = EndX : py(BinaryResources.GetInt(1)) = StartY : py(BinaryResources.GetInt(0)) = EndY
            WID = Math.Sqrt((px(BinaryResources.GetInt(0)) - px(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (py(BinaryResources.GetInt(0)) - py(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
            Dim ang As Double
            ' FindAnglefromX measures a direction from the end and start points. Shifting it by an
            ' angle offset read from BinaryResources gives the direction along which the two faces
            ' are offset.
            ang = GeometryHelpers.FindAnglefromX(px(BinaryResources.GetInt(0)), py(BinaryResources.GetInt(0)), px(BinaryResources.GetInt(1)), py(BinaryResources.GetInt(1)))
            ang = ang + BinaryResources.GetDouble(12)
            ' The two new corners are the end points moved one way along that direction by a
            ' BinaryResources factor times Thickness. The next four lines move the original end
            ' points the same distance the opposite way, so the four entries become the corners of
            ' the wall band.
            px(BinaryResources.GetInt(3)) = px(BinaryResources.GetInt(0)) + BinaryResources.GetDouble(17) * Me.Thickness * Math.Cos(ang)
            px(BinaryResources.GetInt(2)) = px(BinaryResources.GetInt(1)) + BinaryResources.GetDouble(17) * Me.Thickness * Math.Cos(ang)
            py(BinaryResources.GetInt(3)) = py(BinaryResources.GetInt(0)) + BinaryResources.GetDouble(17) * Me.Thickness * Math.Sin(ang)
            py(BinaryResources.GetInt(2)) = py(BinaryResources.GetInt(1)) + BinaryResources.GetDouble(17) * Me.Thickness * Math.Sin(ang)
            px(BinaryResources.GetInt(0)) = px(BinaryResources.GetInt(0)) - BinaryResources.GetDouble(17) * Me.Thickness * Math.Cos(ang)
            px(BinaryResources.GetInt(1)) = px(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(17) * Me.Thickness * Math.Cos(ang)
            py(BinaryResources.GetInt(0)) = py(BinaryResources.GetInt(0)) - BinaryResources.GetDouble(17) * Me.Thickness * Math.Sin(ang)
            py(BinaryResources.GetInt(1)) = py(BinaryResources.GetInt(1)) - BinaryResources.GetDouble(17) * Me.Thickness * Math.Sin(ang)
            Dim txh(BinaryResources.GetInt(15) - 1), tyh(BinaryResources.GetInt(15) - 1) As Integer, i As Integer
            Dim path As New System.Drawing.Drawing2D.GraphicsPath
            Dim pen1 As New System.Drawing.Pen(Color.Black)
            Dim brush As New SolidBrush(MyColor)
            ' Plan coordinates map to the screen as x = sx + SCALE × (px − bd.Xmin) and y = sy +
            ' SCALE × (bd.Ymax − py), so a larger plan Y appears higher on screen. For example, sx
            ' = 0, SCALE = 50, bd.Xmin = 0 and px = 2 give 100, and sy = 0, bd.Ymax = 10 and py =
            ' 4 give 300. The first point is converted before the loop so that each iteration can
            ' add a segment from the previous point.
            i = BinaryResources.GetInt(1)
            txh(i) = sx + SCALE * (px(i) - bd.Xmin)
            tyh(i) = sy + SCALE * (bd.Ymax - py(i))
            ' CloseFigure then adds the closing edge back to the first point.
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(2)
                txh(i) = sx + SCALE * (px(i) - bd.Xmin)
                tyh(i) = sy + SCALE * (bd.Ymax - py(i))
                path.AddLine(txh(i - BinaryResources.GetInt(0)), tyh(i - BinaryResources.GetInt(0)), txh(i), tyh(i))
            Next
            path.CloseFigure()
            Dim ik As Integer
            ' Clamps the stage to the last IsActive entry, so a stage past the end of the array
            ' reuses the final state.
            ik = Math.Min(NSTRY, Me.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            If Me.IsActive(ik) Then dl.FillPath(brush, path)
            If Not IsActive(ik) Then
                pen1.DashStyle = Drawing2D.DashStyle.Dash
                pen1.Color = Color.Gray
            End If
            dl.DrawPath(pen1, path)
        End Sub
        ''' <summary>
        ''' Appends the wall's fields to out without clearing it, in the order String_ToBuildingWall
        ''' reads them. Most fields end with seperator, but BaseElevation, the colour, each IsActive
        ''' entry and the trailing MatCritIndex end with a literal comma. ver selects the layout. Up
        ''' to one BinaryResources threshold, the location is written as three Boolean flags; above
        ''' it, as IsLocationType and LoadBearingType. From a second threshold on, the eCrit and
        ''' MatCritIndex pair is also appended.
        ''' </summary>
        Public Sub ToString(ByRef out As String, ByRef seperator As String, ByRef ver As Double)
            Dim s As String
            Dim b1, b2, bopen As Boolean
            ' For the older layout, 2 maps to b1, 1 to b2 and 0 to bopen. Any other value leaves
            ' all three False.
            Select Case IsLocationType
                Case 2
                    b1 = True
                Case 1
                    b2 = True
                Case 0
                    bopen = True
            End Select
            ' The first field is the upper bound of IsActive, or -1 when the array is missing. The
            ' reader uses it to size the array before the stage flags arrive.
            Dim bdd As Integer
            Try
                bdd = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Catch ex As Exception
                bdd = -1
            End Try
            out = out & bdd & seperator
            out = out & Me.DENS & seperator
            out = out & Me.Height & seperator
            If ver <= BinaryResources.GetDouble(3207) Then
                out = out & b1 & seperator
                out = out & b2 & seperator
                out = out & bopen & seperator
            Else
                out = out & Me.IsLocationType & seperator
                out = out & Me.LoadBearingType & seperator

            End If
            out = out & Me.Load_I & seperator
            out = out & Me.Load_J & seperator
            out = out & Me.Load_K & seperator
            out = out & Me.Load_Index & seperator
            out = out & Me.LoadsType & seperator
            out = out & Me.PERcentOpen & seperator
            out = out & Me.Thickness & seperator
            out = out & Me.Type & seperator
            out = out & Me.USE_MAT & seperator
            out = out & Me.Weight & seperator
            out = out & Me.StartX & seperator
            out = out & Me.EndX & seperator
            out = out & Me.StartY & seperator
            out = out & Me.EndY & seperator
            out = out & Me.BaseElevation & ","
            ' ToArgb gives a signed integer, which Color.FromArgb turns back into the colour in
            ' the reader.
            out = out & Me.MyColor.ToArgb & ","
            ' MaterialRoutines writes the material block with its own delimiters.
            ' String_ToMaterial must consume exactly that block before the stage flags.
            s = MaterialRoutines.Material_ToString(Me.Material, seperator, ver)
            out = out & s

            ' Stage flags are written from the BinaryResources lower bound up to bdd, so a missing
            ' array writes none.
            If bdd >= BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To bdd
                    out = out & Me.IsActive(i) & ","
                Next
            End If
            If ver >= BinaryResources.GetDouble(3208) Then
                out = out & Me.eCrit & seperator & Me.MatCritIndex & ","

            End If

        End Sub
        ''' <summary>
        ''' Parses one wall from line, starting at index, in the order that ToString writes. index
        ''' is ByRef and on return points just past the consumed text, so the caller can go on to
        ''' the next record on the same line. Each field is read by finding the next delimiter from
        ''' index, converting the text in between, and advancing index by the text length plus a
        ''' BinaryResources constant. A missing delimiter makes IndexOf return -1, and Substring
        ''' then throws.
        ''' </summary>
        Public Sub String_ToBuildingWall(ByRef line As String, ByRef index As Integer, ByRef seperator As String, ByRef ver As Double)
            Dim ik As Integer = line.IndexOf(seperator, index)
            Dim substring As String
            substring = line.Substring(index, ik - index)
            ' in1 is the stored upper bound of IsActive. ReDim Preserve resizes the array while
            ' keeping its existing entries. If resizing fails, index is set to -1.
            Dim in1 As Integer = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            Try
                If in1 >= BinaryResources.GetInt(1) Then ReDim Preserve IsActive(in1)
            Catch ex As Exception
                index = -1

            End Try

            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.DENS = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Height = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            Dim bopen, b1, b2 As Boolean
            ' In the older layout, the three flags are read as bopen, b1, b2 and applied in that
            ' order. When more than one is True, b1 wins over b2 and b2 wins over bopen.
            If ver <= BinaryResources.GetDouble(3207) Then
                ik = line.IndexOf(seperator, index)
                substring = line.Substring(index, ik - index)
                bopen = CBool(substring)
                index = index + substring.Length + BinaryResources.GetInt(0)
                ik = line.IndexOf(seperator, index)
                substring = line.Substring(index, ik - index)
                b1 = CBool(substring)
                index = index + substring.Length + BinaryResources.GetInt(0)
                ik = line.IndexOf(seperator, index)
                substring = line.Substring(index, ik - index)
                b2 = CBool(substring)
                index = index + substring.Length + BinaryResources.GetInt(0)
                If bopen Then Me.IsLocationType = BinaryResources.GetInt(3)
                If b2 Then Me.IsLocationType = BinaryResources.GetInt(1)
                If b1 Then Me.IsLocationType = BinaryResources.GetInt(0)
            Else
                ' In the newer layout, GetTextToCharNew converts each field and advances index
                ' itself.
                Me.IsLocationType = UnitConversions.GetTextToCharNew(line, index, seperator)
                Me.LoadBearingType = UnitConversions.GetTextToCharNew(line, index, seperator)


            End If


            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Load_I = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Load_J = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Load_K = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Load_Index = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.LoadsType = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.PERcentOpen = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Thickness = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Type = CInt(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.USE_MAT = CBool(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.Weight = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.StartX = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.EndX = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.StartY = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(seperator, index)
            substring = line.Substring(index, ik - index)
            Me.EndY = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ' BaseElevation and the ARGB colour end with a literal comma whatever seperator is,
            ' mirroring ToString.
            ik = line.IndexOf(",", index)
            substring = line.Substring(index, ik - index)
            Me.BaseElevation = CDbl(substring)
            index = index + substring.Length + BinaryResources.GetInt(0)
            ik = line.IndexOf(",", index)
            substring = line.Substring(index, ik - index)
            Dim argb As Integer = CInt(substring)
            Me.MyColor = System.Drawing.Color.FromArgb(argb)
            index = index + substring.Length + BinaryResources.GetInt(0)

            ' String_ToMaterial advances index past the material block.
            MaterialRoutines.String_ToMaterial(Material, line, index, seperator, ver)
            ' The stage flags are comma-delimited. They are read only when in1 reached the lower
            ' bound, in which case the array was already sized above.
            If in1 >= BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To in1
                    ik = line.IndexOf(",", index)
                    substring = line.Substring(index, ik - index)
                    Me.IsActive(i) = CBool(substring)
                    index = index + substring.Length + BinaryResources.GetInt(0)
                Next
            End If
            ' From the newer version on, eCrit is read up to seperator, and MatCritIndex up to a
            ' terminator character taken from BinaryResources. Older lines fall back to the
            ' resource default for eCrit and -1 for MatCritIndex.
            If ver >= BinaryResources.GetDouble(3208) Then
                Me.eCrit = UnitConversions.GetTextToCharNew(line, index, seperator)
                Me.MatCritIndex = UnitConversions.GetTextToCharNew(line, index, ChrW(BinaryResources.GetInt(24)))
            Else
                eCrit = BinaryResources.GetDouble(1841)
                MatCritIndex = -1

            End If

        End Sub
        ''' <summary>
        ''' Rescales the wall in place. Lengths (Height, the coordinates, BaseElevation and
        ''' Thickness) are multiplied by U.L, and Weight by U.PoissonRatio. DENS is multiplied by
        ''' U.PoissonRatio divided by U.L raised to a BinaryResources exponent.
        ''' ModifyUnits_STRMaterial rescales the material. For example, U.L = 1000 turns StartX =
        ''' 2.5 into 2500. Calling the method twice applies the factors twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoROund As Boolean)
            DENS *= (U.PoissonRatio / U.L ^ BinaryResources.GetDouble(43))
            Height *= U.L
            ModifyUnits_STRMaterial(Me.Material, U, DoROund)
            Weight *= U.PoissonRatio
            StartX *= U.L : EndX *= U.L : StartY *= U.L : EndY *= U.L : BaseElevation *= U.L
            Thickness *= U.L
            ' Rounding happens only when DoROund is set. Weight is rounded to U.rF decimals, and
            ' the coordinates, BaseElevation and Thickness to U.h decimals. Height and DENS are
            ' not rounded here.
            If DoROund Then
                Weight = Math.Round(Weight, U.rF)
                StartX = Math.Round(StartX, U.h) : EndX = Math.Round(EndX, U.h) : StartY = Math.Round(StartY, U.h) : EndY = Math.Round(EndY, U.h) : BaseElevation = Math.Round(BaseElevation, U.h)
                Thickness = Math.Round(Thickness, U.h)
            End If
        End Sub
        ''' <summary>
        ''' Combines only the plan X and Y differences, raised to a BinaryResources exponent and put
        ''' under a square root. The wall's height and elevation therefore do not affect the result.
        ''' </summary>
        Public Function GetLength() As Double
            Dim len As Double
            len = Math.Sqrt((StartX - EndX) ^ BinaryResources.GetDouble(11) + (StartY - EndY) ^ BinaryResources.GetDouble(11))
            Return len
        End Function
        ''' <summary>
        ''' Resets eCrit to the BinaryResources default on every call. If MatCritIndex reaches the
        ''' lower bound, it is clamped to the list count less a BinaryResources constant and stored
        ''' back in clamped form. eCrit then becomes that case's ReturnMinEcrit.
        ''' </summary>
        Public Sub Set_eCritical(ByRef Materials As List(Of DeformationData.DeformationCase))
            eCrit = BinaryResources.GetDouble(1841)
            If MatCritIndex >= BinaryResources.GetInt(1) Then
                MatCritIndex = Math.Min(MatCritIndex, Materials.Count - BinaryResources.GetInt(0))
                eCrit = Materials(MatCritIndex).ReturnMinEcrit

            End If

        End Sub

        ''' <summary>
        ''' Writes the wall as an element named GENNAME, with a lowercase "id" attribute and one
        ''' child element per field. The geometry uses the short tags H, Thk, xb1, yb1, xb2, yb2 and
        ''' zb. IsActive goes through XmlStore.WriteBooleanArrayToXM, and the colour is written as
        ''' its ARGB integer.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            With wn

                .WriteStartElement(GENNAME)
                .WriteAttributeString("id", ID)
                .WriteElementString("H", Me.Height)
                .WriteElementString("Thk", Me.Thickness)
                .WriteElementString("Type", Me.Type)
                .WriteElementString("xb1", Me.StartX)
                .WriteElementString("yb1", Me.StartY)
                .WriteElementString("xb2", Me.EndX)
                .WriteElementString("yb2", Me.EndY)
                .WriteElementString("zb", Me.BaseElevation)
                .WriteElementString("W", Me.Weight)

                XmlStore.WriteBooleanArrayToXM(wn, "IsActive", Me.IsActive)

                .WriteElementString("DENS", Me.DENS)
                .WriteElementString("MyColor", MyColor.ToArgb)
                .WriteElementString("PERcentOpen", Me.PERcentOpen)
                .WriteElementString("USE_MAT", Me.USE_MAT)
                MaterialRoutines.WriteStructuralMaterialToXML(Me.Material, wn, "MAT", "MAT")
                .WriteElementString("LoadsType", Me.LoadsType)
                .WriteElementString("Load_I", Me.Load_I)
                .WriteElementString("Load_J", Me.Load_J)
                .WriteElementString("Load_K", Me.Load_K)
                .WriteElementString("Load_Index", Me.Load_Index)
                .WriteElementString("IsLocationType", Me.IsLocationType)
                .WriteElementString("LoadBearingType", Me.LoadBearingType)
                .WriteElementString("eCrit", Me.eCrit)
                .WriteElementString("MatCritIndex", Me.MatCritIndex)
                .WriteEndElement()
            End With
        End Sub
    End Class

End Module
