Imports System.Xml
Imports System.Drawing.Drawing2D

Partial Module FootingModule

    ''' <summary>
    ''' Holds one pile placed in a footing: its plan offset and rotation within the footing, the
    ''' wrapped pile element, a fixity flag, p-y group factors, a section drawer used for plan
    ''' views, and header plate settings. The initial field values come from BinaryResources.
    ''' </summary>
    Public Class FootingPile
        Public localX As Double
        Public localY As Double
        Public localROT As Double
        ''' <summary>
        ''' The pile's name, coordinates, type, index and section list (MyPile) are read from here
        ''' by the drawing, naming and XML methods below.
        ''' </summary>
        Public Element As MOD_PileClass.Pile = New MOD_PileClass.Pile()
        Public PileIsFixed As Boolean
        Public PyGroup As FactorTools.PYgroupFactors = New FactorTools.PYgroupFactors
        ''' <summary>
        ''' ResetDetailedSection and every non-helical plan Draw reload this drawer from the pile's
        ''' section, so its Outline and Rebars hold whatever was loaded most recently.
        ''' </summary>
        Public ConcreteSectionDrawer As SectionAnalysis.SectionState = New SectionAnalysis.SectionState

        ''' <summary>
        ''' PlateB and PlateT start at the same resource value that Draw, modifyunits and
        ''' ReturnHeaderPlateCoordinatePath compare against with a strict greater-than. A pile
        ''' keeping the default width is therefore neither drawn with a plate outline nor
        ''' unit-scaled.
        ''' </summary>
        Public EmbedmentIntoCap As Double = BinaryResources.GetDouble(3)
        Public UseHeaderPlate As Boolean = CBool(BinaryResources.GetInt(1))
        Public PlateB As Double = BinaryResources.GetDouble(8)
        Public PlateT As Double = BinaryResources.GetDouble(8)


        ''' <summary>
        ''' Copies the scalar fields into F, then gives F new Element and PyGroup objects before
        ''' filling them, so the copy shares neither reference with this pile. The support data goes
        ''' through CopySupport. F's ConcreteSectionDrawer is left untouched.
        ''' </summary>
        Sub Copy(ByRef F As FootingPile)
            F.localX = localX
            F.localY = localY
            F.localROT = localROT
            F.PileIsFixed = PileIsFixed

            F.Element = New MOD_PileClass.Pile()
            F.PyGroup = New FactorTools.PYgroupFactors
            F.EmbedmentIntoCap = EmbedmentIntoCap
            F.UseHeaderPlate = UseHeaderPlate
            F.PlateB = PlateB
            F.PlateT = PlateT

            ' F.PyGroup must already be the new object here, or this call would write into the
            ' group that F had before.
            PyGroup.Copy(F.PyGroup)

            Element.MyPile.CopySupport(Element.MyPile, F.Element.MyPile, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))

        End Sub

        ''' <summary>
        ''' Copies the non-helical section that the pile's Li entry points to into a new
        ''' ConcreteSection, then loads the drawer from it using the project's concrete, rebar and
        ''' general info. maxReinf stays False unless the section Type equals
        ''' BinaryResources.GetInt(18).
        ''' </summary>
        Sub ResetDetailedSection(ByRef project As CountryLookup.ProjectModel)
            Dim maxReinf As Boolean

            Dim NewCSEC As New SectionModule.ConcreteSection(BinaryResources.GetInt(0))
            ' CallByName reads a property, named at run time, from the section object. There is no
            ' handler here, so a bad Li or NonHelicalIndex entry raises an exception in the
            ' caller.
            SectionModule.CopySections(CallByName(CountryLookup.NonHelicalSections(Element.MyPile.Li(BinaryResources.GetInt(1)).NonHelicalIndex), TextDecoder.Decode("", 63699), CallType.Get), NewCSEC)

            If NewCSEC.Type = BinaryResources.GetInt(18) Then maxReinf = CBool(BinaryResources.GetInt(0))
            ConcreteSectionDrawer.SetFromConcreteSection(NewCSEC, BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0)), maxReinf, CBool(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), project.Concrete, project.RebarSteel, project.GeneralInfo, project)

        End Sub

        ''' <summary>
        ''' Draws at the pile element's own X and Y by forwarding to the full overload.
        ''' </summary>
        Sub Draw(ByRef gr As Graphics, ByRef graph As GraphDrawing2.GraphSettings, stage As Integer, x0 As Double, y0 As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, Optional ByVal RotDEG As Double = 0)
            Draw(gr, graph, stage, x0, y0, info, Element.MyPile.X, Element.MyPile.Y, RotDEG)
        End Sub

        ''' <summary>
        ''' Plan drawing works in four steps. It writes the graph extents into the caller's info
        ''' object, converts the given plan point to pixels, and draws either the helical plan or
        ''' the rotated concrete section. It then adds the optional dashed header plate outline and
        ''' the pile name.
        ''' </summary>
        Sub Draw(ByRef gr As Graphics, ByRef graph As GraphDrawing2.GraphSettings, stage As Integer, x0 As Double, y0 As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef DEEPEXrotX As Double, ByRef DEEPEXrotY As Double, Optional ByVal RotDEG As Double = 0)


            Dim multipler As Double


            ' Drawing changes the caller's info object, because its bounds are overwritten from
            ' graph on every call.
            With info
                .Left = graph.Xmin
                .Right = graph.Xmin : .Top = graph.Ymax : .Bottom = graph.Ymin
            End With


            ' The total rotation in degrees is the pile's own rotation plus the caller's rotation.
            ' For example, localROT 30 and RotDEG 15 give 45.
            Dim ROT As Double = localROT + RotDEG
            Dim p1X, p1Y As Integer

            multipler = graph.XScale * info.Span


            ' X runs right from Xmin and Y is flipped downward from Ymax. Both axes use XScale so
            ' the plan is not distorted. For example, x0 50, Xmin 0, XScale 10 and X 3 give p1X
            ' 80.
            p1X = CInt(x0 + (DEEPEXrotX - graph.Xmin) * graph.XScale)
            p1Y = CInt(y0 + (graph.Ymax - DEEPEXrotY) * graph.XScale)


            ' Helical piles draw their own plan using the helical anchor at MyPile.Index.
            If Element.MyPile.IsHelical() Then
                Element.MyPile.DrawPlanHelicalPile(gr, stage, x0, y0, graph, info, CountryLookup.HelicalAnchors(Element.MyPile.Index), DEEPEXrotX, DEEPEXrotY, ROT, Element.MyPile.BottomEnd)
            Else

                ' A fresh copy of the section is loaded on every call. Outline is reset first so
                ' that this pile's path is not added onto the previous one.
                Dim RotCSEC As New SectionModule.ConcreteSection(BinaryResources.GetInt(0))
                SectionModule.CopySections(CallByName(CountryLookup.NonHelicalSections(Element.MyPile.Li(BinaryResources.GetInt(1)).NonHelicalIndex), TextDecoder.Decode("", 59750), CallType.Get), RotCSEC)

                ConcreteSectionDrawer.Outline = New GraphicsPath
                ConcreteSectionDrawer.SetFromConcreteSection(RotCSEC, BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), BinaryResources.GetInt(1), RotCSEC.IsEnabled, BinaryResources.GetInt(0), CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
                ConcreteSectionDrawer.DrawRotatedPlan(gr, x0, y0, graph.XScale, info.Span, GeometryHelpers.ToRadians(BinaryResources.GetDouble(198) - localROT - RotDEG), graph, DEEPEXrotX, DEEPEXrotY, ConcreteSectionDrawer.Outline)

                ' multipler (XScale times info.Span) turns section dimensions into pixels around
                ' p1. The rebar angle is derived from ROT using resource constants.
                ConcreteSectionDrawer.DrawPositionedRebarsRotated(gr, ConcreteSectionDrawer.Rebars, CBool(BinaryResources.GetInt(1)), p1X, p1Y, graph.XScale, multipler, -ROT * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + BinaryResources.GetDouble(12), Color.Black)
                ConcreteSectionDrawer.DrawPositionedSteelBeamsRotated(gr, RotCSEC.SteelBeams, CBool(BinaryResources.GetInt(1)), p1X, p1Y, graph.XScale, multipler, ROT, CountryLookup.Project3D.GeneralInfo)
            End If


            ' The outline is drawn only when the plate is enabled and PlateB exceeds the
            ' threshold. It is a closed four-corner path drawn with a pen whose dash style comes
            ' from resources.
            If UseHeaderPlate Then
                If PlateB > BinaryResources.GetDouble(8) Then
                    Dim P1Path As List(Of SlabReinforcement.SlabPoint) = ReturnHeaderPlateCoordinatePath(info, CBool(BinaryResources.GetInt(0)), RotDEG)
                    Dim ShearPen As New Pen(Brushes.Black)
                    ShearPen.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)

                    PlanRenderer2.DrawClosedNodePathPlan(P1Path, gr, x0, y0, graph, ShearPen)
                End If
            End If
            ' The label sits up and to the left of the pile's pixel point. A new Font is built on
            ' each call.
            gr.DrawString(Element.MyPile.Name, New Font(TextDecoder.Decode("", 62265), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle)), Brushes.Black, p1X - BinaryResources.GetInt(15), p1Y - BinaryResources.GetInt(15))

        End Sub

        ''' <summary>
        ''' Side view dispatches on GeneralType: 0 draws the non-helical pile plus a header plate
        ''' when the element is active in the stage, 1 draws the element with its helical anchor,
        ''' and 2 draws a stone column. Any other value draws nothing. Every exception is swallowed,
        ''' so a partly drawn pile can remain on gr.
        ''' </summary>
        Sub DrawSide(ByRef gr As Graphics, ByRef graph As GraphDrawing2.GraphSettings, stage As Integer, x0 As Double, y0 As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef HahedDist As List(Of Object), ByRef anchors() As MOD_Helical.Helical_Anchor, cdl_a As Boolean, ByRef i As Integer, ByRef fontcon As Font, ByRef con As Integer, Optional ByVal RotDEG As Double = 0, Optional ByVal DrawText As Boolean = False)
            Dim cdLimit As Boolean

            Try
                Select Case Element.MyPile.GeneralType
                    Case 0
                        Element.MyPile.drawNH(gr, CountryLookup.NonHelicalSections(), stage, x0, y0, graph, info, cdl_a, i, cdLimit, con, fontcon, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                        If UseHeaderPlate AndAlso Element.IsActive(stage) Then
                            ' The plan angle is converted with resource constants before its
                            ' cosine is taken. DrawHeaderPlate receives that cosine.
                            Dim Angle As Double = Math.Cos(Element.AnglePlan() / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                            Element.DrawHeaderPlate(gr, stage, EmbedmentIntoCap, PlateT, PlateB, x0, y0, graph, Pens.Black, info, Angle)
                        End If
                    Case 1
                        Element.Draw(gr, anchors(Element.MyPile.Index), stage, x0, y0, graph, info, cdl_a, i, cdLimit, con, fontcon, UseHeaderPlate, EmbedmentIntoCap, PlateB, PlateT)

                    Case 2
                        Element.MyPile.drawStoneColumn(gr, CountryLookup.Project3D.StoneColumnSections, stage, x0, y0, graph, info, cdl_a, i, cdLimit, con, fontcon, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                End Select

                ' The label is placed at the far end of the pile: from the element's X and Z it
                ' steps back GetLength along Element.Angle. Unlike the plan view, this uses YScale
                ' vertically, and the label is shifted down by a resource offset.
                If DrawText Then gr.DrawString(Element.MyPile.Name, UnitConversions.LabelFont, Brushes.Black, CInt(x0 + (Element.MyPile.X - Element.MyPile.GetLength() * Math.Cos(GeometryHelpers.ToRadians(Element.Angle())) - graph.Xmin) * graph.XScale), CInt(y0 + (graph.Ymax - (Element.Z() - Element.MyPile.GetLength() * Math.Sin(GeometryHelpers.ToRadians(Element.Angle())))) * graph.YScale) + BinaryResources.GetInt(26))
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Writes one wrapping element, named Element_Name, carrying StartName as an attribute.
        ''' Each pile in list order is nested inside it through WriteToXML.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef PileList As List(Of FootingPile), ByRef StartName As String, Optional ByRef Element_Name As String = "FootingPileList")
            w.WriteStartElement(Element_Name)
            w.WriteAttributeString(TextDecoder.Decode("", 58029), StartName)

            For Each f In PileList
                f.WriteToXML(w)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The list is cleared first. Each child whose local name matches the decoded pile tag
        ''' becomes a new FootingPile, and any other child is skipped.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef XL As XmlNode, ByRef PileList As List(Of FootingPile))
            PileList.Clear()
            For Each child As XmlNode In XL.ChildNodes
                Select Case child.LocalName
                    Case TextDecoder.Decode("", 62835)
                        Dim f As New FootingPile
                        f.ReadFromXML(child)
                        PileList.Add(f)
                End Select

            Next
        End Sub
        ''' <summary>
        ''' The numbers and flags are written with CStr and read back with CDbl/CBool, which both
        ''' use the current culture. A file therefore reads back correctly only under a matching
        ''' number format. The PyGroup and the pile's own XML are nested last.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter)
            w.WriteStartElement(TextDecoder.Decode("", 58525))
            w.WriteAttributeString(TextDecoder.Decode("", 62490), Element.MyPile.Name)

            w.WriteElementString(TextDecoder.Decode("", 63255), CStr(localX))
            w.WriteElementString(TextDecoder.Decode("", 60491), CStr(localY))
            w.WriteElementString(TextDecoder.Decode("", 61775), CStr(localROT))
            w.WriteElementString(TextDecoder.Decode("", 61195), CStr(PileIsFixed))
            w.WriteElementString(TextDecoder.Decode("", 62098), CStr(UseHeaderPlate))
            w.WriteElementString(TextDecoder.Decode("", 61327), CStr(EmbedmentIntoCap))
            w.WriteElementString(TextDecoder.Decode("", 60909), CStr(PlateB))
            w.WriteElementString(TextDecoder.Decode("", 60577), CStr(PlateT))


            PyGroup.WriteToXML(w, TextDecoder.Decode("", 57918))
            Element.MyPile.WriteToXML(w, Element.MyPile.Name)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Children may arrive in any order. Any value that is absent keeps its current value,
        ''' which for a new pile is the field default. Bad text in a numeric or boolean child makes
        ''' CDbl/CBool throw to the caller.
        ''' </summary>
        Sub ReadFromXML(ByRef XL As XmlNode)
            For Each xmlF As XmlNode In XL.ChildNodes
                Select Case xmlF.LocalName
                    Case TextDecoder.Decode("", 59031)
                        localY = CDbl(xmlF.InnerText)
                    Case TextDecoder.Decode("", 61930)
                        localX = CDbl(xmlF.InnerText)
                    Case TextDecoder.Decode("", 62220)
                        localROT = CDbl(xmlF.InnerText)
                    Case TextDecoder.Decode("", 61871)
                        UseHeaderPlate = CBool(xmlF.InnerText)
                    Case TextDecoder.Decode("", 58858)
                        PlateB = CDbl(xmlF.InnerText)
                    Case TextDecoder.Decode("", 61108)
                        PlateT = CDbl(xmlF.InnerText)
                    Case TextDecoder.Decode("", 61126)
                        EmbedmentIntoCap = CDbl(xmlF.InnerText)
                    Case TextDecoder.Decode("", 59891)
                        Element.MyPile.ReadFromXML(xmlF)
                    Case TextDecoder.Decode("", 62389)
                        PileIsFixed = CBool(xmlF.InnerText)
                    Case TextDecoder.Decode("", 63269)
                        PyGroup.ReadFromXML(xmlF)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Helical piles take their name from the anchor table. Other piles read a property of
        ''' their non-helical section through CallByName. Any exception, such as a bad index,
        ''' returns a fixed decoded fallback string.
        ''' </summary>
        Function GetPileName() As String
            Try
                If Element.IsHelical() Then
                    GetPileName = CountryLookup.HelicalAnchors(Element.MyPile.Index).Name
                Else

                    GetPileName = CStr(CallByName(CountryLookup.NonHelicalSections(Element.MyPile.Li(BinaryResources.GetInt(1)).NonHelicalIndex), TextDecoder.Decode("", 59883), CallType.Get))

                End If
            Catch ex As Exception
                Return TextDecoder.Decode("", 59736)
            End Try
        End Function

        ''' <summary>
        ''' The tip lies below the head by the length times the sine of the pile angle. For example,
        ''' Z 0, length 10 and angle 30 degrees give -5, and at 90 degrees the tip is at -10.
        ''' </summary>
        Function GetPileTipElevation() As Double
            Dim Len As Double = Element.MyPile.GetLength
            Return Element.Z() - Len * Math.Sin(GeometryHelpers.ToRadians(Element.MyPile.Angle))
        End Function

        ''' <summary>
        ''' Plan offsets are scaled by the length factor, and the embedment and plate sizes by the D
        ''' factor. Plate sizes at or below the threshold are neither scaled nor rounded. When
        ''' rounding is on, values are rounded to conv.i digits, and an embedment that rounds below
        ''' the threshold falls back to the default resource value.
        ''' </summary>
        Sub modifyunits(ByRef conv As UnitConversions.UnitConversion, ByRef roundValues As Boolean, ByRef CSEC_CON As SummaryTableBuilder.DesignSection)
            localX *= conv.L
            localY *= conv.L
            Element.ModifyUnits(conv, roundValues, CSEC_CON)

            EmbedmentIntoCap *= conv.D
            If PlateB > BinaryResources.GetDouble(8) Then PlateB *= conv.D
            If PlateT > BinaryResources.GetDouble(8) Then PlateT *= conv.D

            If roundValues Then
                EmbedmentIntoCap = Math.Round(EmbedmentIntoCap, conv.i)
                If EmbedmentIntoCap < BinaryResources.GetDouble(8) Then EmbedmentIntoCap = BinaryResources.GetDouble(3)
                If PlateB > BinaryResources.GetDouble(8) Then PlateB = Math.Round(PlateB, conv.i)
                If PlateT > BinaryResources.GetDouble(8) Then PlateT = Math.Round(PlateT, conv.i)
            End If

        End Sub

        Sub DrawPlanShearReaction(ByRef gr As Graphics, ByRef graph As GraphDrawing2.GraphSettings, stage As Integer, x0 As Double, y0 As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, Optional ByVal RotDEG As Double = 0)
            With Element.MyRes.StressPoints(stage).PYpileRES3D(BinaryResources.GetInt(1))
            End With
        End Sub

        ''' <summary>
        ''' Builds a square of half-width PlateB times Span divided by a resource value, centred on
        ''' the element's X and Y. The corners run (-,-), (-,+), (+,+), (+,-) as one closed loop.
        ''' The square is raised by the embedment, and by the plate thickness when AddPlate is set,
        ''' only when the embedment exceeds the threshold.
        ''' </summary>
        Function ReturnHeaderPlateCoordinatePath(ByRef info As ProjectInfoHelper.ProjectInfo2, ByVal AddPlate As Boolean, ByRef PlanDrawingAngle As Double) As List(Of SlabReinforcement.SlabPoint)
            Dim PileDeepCradleCoords As New List(Of SlabReinforcement.SlabPoint)
            Dim EmbedsP As Double = PlateB * info.Span / BinaryResources.GetDouble(11)

            Dim ZP As Double = Element.Z()
            If EmbedmentIntoCap > BinaryResources.GetDouble(8) Then
                ZP += EmbedmentIntoCap * info.Span
                If AddPlate Then ZP += PlateT * info.Span
            End If

            Dim RotRad As Double
            RotRad = GeometryHelpers.ToRadians(PlanDrawingAngle + localROT)


            PileDeepCradleCoords.Add(New SlabReinforcement.SlabPoint With {.X = Element.X() - EmbedsP, .Y = Element.Y() - EmbedsP, .Z = ZP})

            PileDeepCradleCoords.Add(New SlabReinforcement.SlabPoint With {.X = Element.X() - EmbedsP, .Y = Element.Y() + EmbedsP, .Z = ZP})

            PileDeepCradleCoords.Add(New SlabReinforcement.SlabPoint With {.X = Element.X() + EmbedsP, .Y = Element.Y() + EmbedsP, .Z = ZP})

            PileDeepCradleCoords.Add(New SlabReinforcement.SlabPoint With {.X = Element.X() + EmbedsP, .Y = Element.Y() - EmbedsP, .Z = ZP})

            ' The corners are rotated about the pile point by the plan angle plus localROT. The
            ' rotation is skipped when that angle equals the resource value.
            If RotRad <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(PileDeepCradleCoords, Element.X(), Element.Y(), RotRad)
            Return PileDeepCradleCoords
        End Function

        ''' <summary>
        ''' Returns the point AxialLen along the pile from its head. The vertical drop is AxialLen
        ''' times the sine of the pile angle, and the horizontal run is AxialLen times the cosine,
        ''' split into X and Y by the plan rotation. For example, angle 0, rotation 0 and AxialLen 2
        ''' give X minus 2 at the same Y and Z.
        ''' </summary>
        Function GetNodePositionAtLength(ByRef PlanAngle As Double, ByRef AxialLen As Double) As NodeTools.Node

            Dim rotRad As Double

            Dim ROT As Double = localROT + PlanAngle
            rotRad = GeometryHelpers.ToRadians(ROT)

            Dim DEPTHNodeDim As New NodeTools.Node(CBool(BinaryResources.GetInt(1))) With {.X = Element.X() - AxialLen * Math.Cos(GeometryHelpers.ToRadians(Element.Angle())) * Math.Cos(rotRad) _
            , .Y = Element.Y() - AxialLen * Math.Cos(GeometryHelpers.ToRadians(Element.Angle())) * Math.Sin(rotRad) _
            , .Z = Element.Z() - AxialLen * Math.Sin(GeometryHelpers.ToRadians(Element.Angle()))}


            Return DEPTHNodeDim

        End Function
    End Class


    ''' <summary>
    ''' A link between two nodes, with its angles measured from N1 to N2 by FindAnglefromX. The
    ''' normal angle subtracts a resource constant, and the DEG variant converts that result to
    ''' degrees.
    ''' </summary>
    Public Class FootingLink
        Public N1 As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))
        Public N2 As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))
        Public RES As New List(Of WallAnalysis.WallSolver)

        Function GetAngle() As Double
            Return GeometryHelpers.FindAnglefromX(N1, N2)
        End Function
        Function GetNormalAngle() As Double
            Return GeometryHelpers.FindAnglefromX(N1, N2) - BinaryResources.GetDouble(12)
        End Function
        Function GetNormalAngleDEG() As Double
            Return GeometryHelpers.DEG(GeometryHelpers.FindAnglefromX(N1, N2) - BinaryResources.GetDouble(12))
        End Function
    End Class


End Module
