' Draws a pile that sits in a footing, saves and loads it as XML, converts its units, and builds
' its header-plate outline; a second class gives a straight wall segment its direction angles.
' DrawSide picks a renderer from the wrapped pile's GeneralType and can then label the pile tip.
' WriteToXML and ReadFromXML exchange the plan offsets, rotation, fixity and header-plate sizes as
' named child elements, and hand the nested pile and group-factor data to their own writers and
' readers. modifyunits rescales the offsets and plate sizes, and ReturnHeaderPlateCoordinatePath
' places the rotated square plate in model coordinates at the height those sizes imply.
Partial Module MOD_Footings
    Partial Public Class FootingPile

        ''' <summary>
        ''' Case 0 draws a non-helical pile, plus its header plate when one is used and the pile is
        ''' active at stage MyN; case 1 hands the plate data to the helical Draw; case 2 draws stone
        ''' columns. Any exception is caught and ignored, so the method returns with whatever was
        ''' already drawn.
        ''' </summary>
        Public Sub DrawSide(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Double, Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef NHsections As List(Of Object), ByRef HA() As Helical_Anchor, ByVal ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font, ByRef ResultOpt As Integer, Optional FootingTHETA As Double = 0, Optional DrawNameAtBottom As Boolean = False)
            Dim W As Boolean
            Try
                Select Case MyPile.MyPile.GeneralType
                    Case 0
                        Dim dummy As Boolean = False
                        MyPile.MyPile.drawNH(g, ModMain.NonHelicalSections, MyN, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, W, ResultOpt, MyFont, False, dummy, 0, 0, 0)
                        If Me.UseHeaderPlate Then
                            If MyPile.IsActive(MyN) = True Then
                                ' AnglePlan is in degrees, and /360*2π turns it into radians; the
                                ' value passed on is its cosine, so a plan angle of 60° gives 0.5.
                                Dim THETAfoot As Double = Math.Cos(MyPile.AnglePlan() / 360 * 2 * Math.PI)
                                MyPile.DrawHeaderPlate(g, MyN, Me.EmbedmentIntoCap, Me.PlateT, Me.PlateB, Xo, Yo, MyG, Pens.Black, MyI, THETAfoot)
                            Else

                            End If
                        End If
                    Case 1
                        ' The helical anchor is chosen from HA by the pile's own Index, so that
                        ' index must fall inside HA or the outer Catch ends the drawing.
                        MyPile.Draw(g, HA(MyPile.MyPile.Index), MyN, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, W, ResultOpt, MyFont, UseHeaderPlate, EmbedmentIntoCap, PlateB, PlateT)
                    Case 2
                        Dim dummy As Boolean = False
                        MyPile.MyPile.drawStoneColumn(g, MOD_3D_Project.Project3D.StoneColumnSections, MyN, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, W, ResultOpt, MyFont, False, dummy, 0, 0, 0)
                End Select
                If DrawNameAtBottom Then
                    ' The label is placed at the pile tip: X minus length·cos(angle) across and Z
                    ' minus length·sin(angle) down, mapped to screen with Y flipped against Ymax,
                    ' then moved 15 pixels lower. For example, length 10 at 90° puts it directly
                    ' under the head at Z−10.
                    g.DrawString(MyPile.MyPile.Name, MyFontSmall, Brushes.Black, CInt(Xo + ((MyPile.MyPile.X - MyPile.MyPile.GetLength * Math.Cos(ToRadians(MyPile.Angle))) - MyG.Xmin) * MyG.XScale), CInt(Yo + ((MyG.Ymax - (MyPile.Z - MyPile.MyPile.GetLength * Math.Sin(ToRadians(MyPile.Angle)))) * MyG.YScale)) + 15)
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Writes one FootingPile element whose ID attribute is the pile name, holding one child
        ''' element per field as text from CStr, followed by the group-factor block and the nested
        ''' pile.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter)
            w.WriteStartElement("FootingPile")
            w.WriteAttributeString("ID", Me.MyPile.MyPile.Name)
            w.WriteElementString("localX", CStr(localX))
            w.WriteElementString("localY", CStr(localY))
            w.WriteElementString("localROT", CStr(localROT))
            w.WriteElementString("PileIsFixed", CStr(PileIsFixed))
            w.WriteElementString("UseHeaderPlate", CStr(UseHeaderPlate))
            w.WriteElementString("EmbedmentIntoCap", CStr(Me.EmbedmentIntoCap))
            w.WriteElementString("PlateB", CStr(Me.PlateB))
            w.WriteElementString("PlateT", CStr(Me.PlateT))
            Me.UserPY.WriteToXML(w, "UserGroupFactors")
            MyPile.MyPile.WriteToXML(w, MyPile.MyPile.Name)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Child elements are matched by local name in any order; unknown names are skipped, and a
        ''' field with no element keeps its current value. Text is converted by implicit assignment,
        ''' except PileIsFixed, which goes through CBool.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each childNode As Xml.XmlNode In XL.ChildNodes
                Select Case childNode.LocalName
                    Case "localX"
                        Me.localX = childNode.InnerText
                    Case "localY"
                        Me.localY = childNode.InnerText
                    Case "localROT"
                        Me.localROT = childNode.InnerText
                    Case "UseHeaderPlate"
                        Me.UseHeaderPlate = childNode.InnerText
                    Case "PlateB"
                        Me.PlateB = childNode.InnerText
                    Case "PlateT"
                        Me.PlateT = childNode.InnerText
                    Case "EmbedmentIntoCap"
                        Me.EmbedmentIntoCap = childNode.InnerText
                    Case "HelicalPile"
                        MyPile.MyPile.ReadFromXML(childNode)
                    Case "PileIsFixed"
                        PileIsFixed = CBool(childNode.InnerText)
                    Case "PYgroupFactors"
                        Me.UserPY.ReadFromXML(childNode)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' A helical pile takes its name from the global anchor table by Index; any other pile
        ''' takes it from the section named by its first segment Li(0). Any failure, such as an
        ''' index out of range, returns "N/A".
        ''' </summary>
        Public Function GetPileName() As String

            Try
                If Me.MyPile.IsHelical = True Then
                    Return ModMain.HelicalAnchors(MyPile.MyPile.Index).Name
                Else
                    Return ModMain.NonHelicalSections(Me.MyPile.MyPile.Li(0).NonHelicalIndex).Name

                End If
            Catch ex As Exception
                Return "N/A"
            End Try

        End Function
        Public Function GetPileTipElevation() As Double
            Dim L As Double = MyPile.MyPile.GetLength
            ' Elevation drops by length·sin(angle): Z 0, length 20 and a 30° angle give −10.
            Return MyPile.Z - L * Math.Sin(ToRadians(MyPile.MyPile.Angle))
        End Function
        ''' <summary>
        ''' The plan offsets scale by the length factor .L and the cap and plate sizes by .D. Plate
        ''' sizes are scaled and rounded only when positive, so a zero or negative value is left as
        ''' it is.
        ''' </summary>
        Public Sub modifyunits(ByRef Utemp As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef DS As MOD_DesignSection.DesignSection)
            With Utemp
                Me.localX *= .L
                Me.localY *= .L

                MyPile.ModifyUnits(Utemp, DoRound, DS)
                Me.EmbedmentIntoCap *= .D
                If Me.PlateB > 0 Then Me.PlateB *= .D
                If Me.PlateT > 0 Then Me.PlateT *= .D
                If DoRound Then
                    Me.EmbedmentIntoCap = Math.Round(Me.EmbedmentIntoCap, .i)
                    ' After rounding, any negative embedment becomes exactly −1.
                    ' ReturnHeaderPlateCoordinatePath raises the plate only when the embedment is
                    ' above zero.
                    If EmbedmentIntoCap < 0 Then EmbedmentIntoCap = -1
                    If Me.PlateB > 0 Then Me.PlateB = Math.Round(Me.PlateB, .i)
                    If Me.PlateT > 0 Then Me.PlateT = Math.Round(Me.PlateT, .i)
                End If
            End With
        End Sub

        Public Sub DrawPlanShearReaction(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Double, Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional FootingTHETA As Double = 0)
            Dim MyPF As PileResults3D = MyPile.MyRes.StressPoints(MyN).PYpileRES3D(0)

        End Sub
        ''' <summary>
        ''' Returns four corners of a square plate of side PlateB centred on the pile head, in the
        ''' order (−,−), (−,+), (+,+), (+,−). They are then turned about the head by the footing
        ''' angle plus localROT, both in degrees.
        ''' </summary>
        Public Function ReturnHeaderPlateCoordinatePath(ByRef MyI As ProjectInfoHelper.ProjectInfo2, IsCompression As Boolean, ByRef THETAfootDEG As Double) As List(Of SlabReinforcement.SlabPoint)

            Dim NewPath As New List(Of SlabReinforcement.SlabPoint)
            ' ConvDX converts the plate size to model units first: PlateB 12 with ConvDX 1/12
            ' gives a half-width of 0.5, so a 1×1 square.
            Dim HW As Double = PlateB * MyI.ConvDX / 2
            Dim THIS_ZC As Double = MyPile.Z
            ' With zero or negative embedment the outline stays at the pile-head Z, whether the
            ' load is compression or not. Otherwise it rises by the embedment, and for compression
            ' also by the plate thickness.
            If Me.EmbedmentIntoCap > 0 Then
                THIS_ZC += Me.EmbedmentIntoCap * MyI.ConvDX
                If IsCompression Then
                    THIS_ZC += PlateT * MyI.ConvDX
                End If
            End If
            Dim ThisTHETA As Double = ToRadians(THETAfootDEG + Me.localROT)
            NewPath.Add(New SlabReinforcement.SlabPoint With {.X = MyPile.X - HW, .Y = MyPile.Y - HW, .Z = THIS_ZC})
            NewPath.Add(New SlabReinforcement.SlabPoint With {.X = MyPile.X - HW, .Y = MyPile.Y + HW, .Z = THIS_ZC})
            NewPath.Add(New SlabReinforcement.SlabPoint With {.X = MyPile.X + HW, .Y = MyPile.Y + HW, .Z = THIS_ZC})
            NewPath.Add(New SlabReinforcement.SlabPoint With {.X = MyPile.X + HW, .Y = MyPile.Y - HW, .Z = THIS_ZC})
            ' At zero the corners are already axis-aligned, so the rotation call is skipped.
            If ThisTHETA <> 0 Then
                Rotate_CoordinatesMult(NewPath, MyPile.X, MyPile.Y, ThisTHETA)

            End If
            Return NewPath
        End Function
    End Class
    ''' <summary>
    ''' A wall segment from N1 to N2 with its list of results. GetNormalAngle subtracts π/2 from the
    ''' segment's angle, so a wall running along +Y at π/2 has a normal of 0; GetNormalAngleDEG
    ''' gives the same value in degrees.
    ''' </summary>
    Public Class PerimeterWall
        Public N1 As New NodeTools.NODE
        Public N2 As New NodeTools.NODE
        Public RES As New List(Of WallResults)
        Public Function GetAngle() As Double
            Return FindAnglefromX(N1, N2)
        End Function
        Public Function GetNormalAngle() As Double
            Return FindAnglefromX(N1, N2) - Math.PI / 2
        End Function
        Public Function GetNormalAngleDEG() As Double
            Return DEG(FindAnglefromX(N1, N2) - Math.PI / 2)
        End Function
    End Class
End Module
