''' <summary>
''' Models fill zones and computes their weight and vertical centroid. Each zone is a footprint in
''' Points plus a thickness, a base elevation, a top elevation and a mode that picks how the top is
''' found. Shared SetNumberOfBoxes cuts a selection into a grid of zones, and each cell's corners
''' pass through SetRect into AddArrayToPTS, which replaces Points. The weight methods go the other
''' way: SetPointArrayFromPTS turns Points back into arrays for the GeometryHelpers area and
''' centroid, and the result is scaled by heights from ReturnFillTopElevation and
''' ReturnFillBotomElevation. Zones are saved and loaded by paired XML methods whose element names
''' differ from the field names, and ModifyUnits rescales lengths.
''' </summary>
Module FillZoneTools

    Public Class FillZone

        ''' <summary>
        ''' Footprint vertices in order. AddArrayToPTS clears and refills this list, and
        ''' SetPointArrayFromPTS reads it back by index, so the area routines take their vertex
        ''' order from it.
        ''' </summary>
        Public Points As New List(Of GraphDrawing2.DataPoint)

        ''' <summary>
        ''' These defaults come from BinaryResources at construction, so zones made by
        ''' SetNumberOfBoxes or ReadXML keep them wherever they are not overwritten.
        ''' </summary>
        Public Id As Integer = BinaryResources.GetInt(0)
        Public Thickness As Double = BinaryResources.GetDouble(60)
        Public BaseElevation As Double
        Public ElevationMode As Integer = BinaryResources.GetInt(1)

        ''' <summary>
        ''' These are the ElevationMode values that ReturnFillTopElevation recognises; any other
        ''' value gives a top elevation of 0.
        ''' </summary>
        Public Const ModeTopFromInput As Integer = 0
        Public Const ModeTopFromBottom As Integer = 1
        Public Const ModeTopFixed As Integer = 2

        ''' <summary>
        ''' Its meaning depends on ElevationMode: an offset added to the bottom in
        ''' ModeTopFromBottom, the top itself in ModeTopFixed, and unused in ModeTopFromInput.
        ''' ModifyUnits does not rescale it.
        ''' </summary>
        Public TopElevation As Double

        ''' <summary>
        ''' Builds a new Points list holding the same entries as the source, so adding or removing
        ''' points on the copy leaves the original list unchanged.
        ''' </summary>
        Public Function Clone() As FillZone
            Dim copy As New FillZone
            For Each pt In Me.Points
                copy.Points.Add(pt)
            Next
            copy.Id = Me.Id
            copy.Thickness = Me.Thickness
            copy.BaseElevation = Me.BaseElevation
            copy.ElevationMode = Me.ElevationMode
            copy.TopElevation = Me.TopElevation
            Return copy
        End Function

        ''' <summary>
        ''' Writes the four corners of an axis-aligned rectangle into slots GetInt(1), GetInt(0),
        ''' GetInt(3) and GetInt(2) of arrays sized by GetInt(15), then replaces Points with them.
        ''' PX1 2, PY1 3, dx 4 and dy 5 give (2, 3), (2, 8), (6, 8), (6, 3) in that slot order. Any
        ''' slot not written stays 0 and is still copied by AddArrayToPTS.
        ''' </summary>
        Public Sub SetRect(ByRef PX1 As Double, ByRef PY1 As Double, ByRef dx As Double, ByRef dy As Double)
            Dim px(BinaryResources.GetInt(15) - 1) As Double
            Dim py(BinaryResources.GetInt(15) - 1) As Double
            px(BinaryResources.GetInt(1)) = PX1
            py(BinaryResources.GetInt(1)) = PY1
            px(BinaryResources.GetInt(0)) = PX1
            py(BinaryResources.GetInt(0)) = PY1 + dy
            ' This corner is derived from the second corner, so the two assignments above must run
            ' first.
            px(BinaryResources.GetInt(3)) = px(BinaryResources.GetInt(0)) + dx
            py(BinaryResources.GetInt(3)) = py(BinaryResources.GetInt(0))

            ' Takes its x from the third corner and its y from the first, so it must come after
            ' both.
            px(BinaryResources.GetInt(2)) = px(BinaryResources.GetInt(3))
            py(BinaryResources.GetInt(2)) = py(BinaryResources.GetInt(1))

            AddArrayToPTS(px, py)
        End Sub

        ''' <summary>
        ''' Splits a selection into nx by ny equal rectangles separated by gaps of
        ''' crownbreathborder, after pulling every edge in by CrownsSLopeTransition. Each zone gets
        ''' baseLevel and fillThickness, while Id, ElevationMode and TopElevation keep their
        ''' constructor values. The list runs column by column: every y cell of one x comes before
        ''' the next x.
        ''' </summary>
        Public Shared Function SetNumberOfBoxes(ByRef nx As Integer, ByRef ny As Integer,
                                                ByRef CrownsSLopeTransition As Double,
                                                ByRef crownbreathborder As Double,
                                                ByRef endpntX As Double, ByRef endpntY As Double,
                                                ByRef SelectionWidth As Double,
                                                ByRef SelectionLength As Double, ByRef baseLevel As Double,
                                                ByRef fillThickness As Double
                                                ) As List(Of FillZone)
            Dim bx = SelectionWidth - BinaryResources.GetDouble(11) * CrownsSLopeTransition
            Dim by = SelectionLength - BinaryResources.GetDouble(11) * CrownsSLopeTransition
            ' Returns Nothing, not an empty list, when either shrunk dimension is at or below
            ' GetDouble(8), so callers must test for Nothing.
            If bx <= BinaryResources.GetDouble(8) Or by <= BinaryResources.GetDouble(8) Then Return Nothing

            Dim px0 = endpntX + CrownsSLopeTransition
            ' Grid origin: x starts CrownsSLopeTransition to the right of endpntX; y starts
            ' SelectionLength / GetDouble(11) below endpntY and is then moved up by the same
            ' offset.
            Dim py0 = endpntY - SelectionLength / BinaryResources.GetDouble(11) + CrownsSLopeTransition

            Dim zones As List(Of FillZone) = New List(Of FillZone)

            ' Cell size is the shrunk width less the gaps between cells, shared among nx cells. An
            ' nx or ny of zero divides a Double by zero and gives a non-finite size instead of an
            ' exception.
            Dim dx = (SelectionWidth - BinaryResources.GetDouble(11) * CrownsSLopeTransition - crownbreathborder * (nx - BinaryResources.GetInt(0))) / nx
            Dim dy = (SelectionLength - BinaryResources.GetDouble(11) * CrownsSLopeTransition - crownbreathborder * (ny - BinaryResources.GetInt(0))) / ny

            For x = BinaryResources.GetInt(1) To nx - BinaryResources.GetInt(0)
                ' Only the offset is rounded, to GetInt(2) decimals; the dx passed to SetRect is
                ' not rounded. Example: px0 5, dx 2.5, border 0.5 and x 2 give 5 + 6 = 11.
                Dim px = px0 + Math.Round(x * (dx + crownbreathborder), BinaryResources.GetInt(2))
                For y = BinaryResources.GetInt(1) To ny - BinaryResources.GetInt(0)
                    Dim py = py0 + Math.Round(y * (dy + crownbreathborder), BinaryResources.GetInt(2))
                    Dim zone As New FillZone

                    zone.BaseElevation = baseLevel
                    zone.Thickness = fillThickness
                    zone.SetRect(px, py, dx, dy)
                    zones.Add(zone)
                Next
            Next
            Return zones
        End Function

        ''' <summary>
        ''' Replaces Points with one point per index from GetInt(1) to the upper bound of px. py
        ''' must reach at least that bound, or the indexing throws after Points has already been
        ''' cleared.
        ''' </summary>
        Public Sub AddArrayToPTS(ByRef px() As Double, ByRef py() As Double)
            Points.Clear()
            Dim uba = px.GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To uba
                Dim f As New GraphDrawing2.DataPoint
                f.X = px(i)
                f.Y = py(i)
                Points.Add(f)
            Next
        End Sub

        ''' <summary>
        ''' Resizes both caller arrays to exactly Points.Count entries, because the upper bound fx +
        ''' GetInt(0) - 1 reduces to Count - 1. ReDim discards the caller's old contents. An empty
        ''' Points gives empty arrays.
        ''' </summary>
        Public Sub SetPointArrayFromPTS(ByRef px() As Double, ByRef py() As Double)
            Dim fx = Points.Count - BinaryResources.GetInt(0)
            ReDim px(fx + BinaryResources.GetInt(0) - 1)
            ReDim py(fx + BinaryResources.GetInt(0) - 1)
            For i = BinaryResources.GetInt(1) To fx
                px(i) = Points(i).X
                py(i) = Points(i).Y
            Next
        End Sub

        ''' <summary>
        ''' Returns the polygon area and writes its centroid in the footprint's own coordinates. The
        ''' area must be computed first because Region_Area_Centroid takes it as input.
        ''' </summary>
        Public Function AreaAndLocalCentroid(ByRef locX As Double, ByRef locY As Double) As Double
            Dim px() As Double
            Dim py() As Double
            SetPointArrayFromPTS(px, py)
            Dim area = GeometryHelpers.Region_Area(px, py, BinaryResources.GetInt(0) <> 0)

            GeometryHelpers.Region_Area_Centroid(px, py, area, locX, locY)

            Return area
        End Function

        ''' <summary>
        ''' Returns the area times a stack of weighted heights and writes zCentroid and xCentroid.
        ''' Three layers stack up from the bottom: up to the lower of Amatch and the top with
        ''' degTRBR, from Amatch up to the top with wtAbove, and from the top up to Amatch with
        ''' bheight. At most one of the last two is nonzero. Example: area 2, bottom 0, top 4,
        ''' Amatch 3, degTRBR 10 and wtAbove 20 give layers of 3 and 1, and a weight of 2 * (30 +
        ''' 20) = 100.
        ''' </summary>
        Public Function WeightAndCentroidEL(ByRef TRX As Double, ByRef [TRY] As Double,
                                            ByRef wtAbove As Double, ByRef degTRBR As Double,
                                            ByRef Amatch As Double,
                                            ByRef zCentroid As Double, ByRef xCentroid As Double,
                                            ByRef xOffset As Double, ByRef bheight As Double) As Double
            Dim AA_LocCentroidX, AA_LocCentroidY As Double
            Dim A_Wt As Double = AreaAndLocalCentroid(AA_LocCentroidX, AA_LocCentroidY)
            ' The footprint's y centroid is discarded; only x is shifted by xOffset.
            xCentroid = xOffset + AA_LocCentroidX
            ' TRX feeds the top only in ModeTopFromInput, while TRY sets the bottom in every mode.
            Dim zTOP As Double = ReturnFillTopElevation(TRX, [TRY])
            Dim zbot As Double = ReturnFillBotomElevation([TRY])
            Dim fwlh As Double = System.Math.Max(zTOP - zbot, BinaryResources.GetDouble(8))
            Dim fwVhp As Double
            Dim fwTRC As Double = System.Math.Min(Amatch, zTOP) - zbot
            fwTRC = System.Math.Max(fwTRC, BinaryResources.GetDouble(8))
            Dim fwP2C As Double
            ' Exactly one of these two blocks runs, and the variable of the other stays 0.
            If Amatch <= zTOP Then
                fwP2C = System.Math.Max(zTOP - Amatch, BinaryResources.GetDouble(8))
            End If
            If Amatch > zTOP Then
                fwVhp = Amatch - zTOP
            End If
            Dim fbw As Double = A_Wt * (fwTRC * degTRBR + fwP2C * wtAbove + fwVhp * bheight)
            ' Each layer's moment about the bottom is divided by the weight. A zero area makes fbw
            ' 0, so this Double division gives NaN rather than an exception.
            Dim fb2 As Double = (fwTRC * fwTRC * degTRBR / BinaryResources.GetDouble(11) + (fwTRC + fwP2C / BinaryResources.GetDouble(11)) * fwP2C * wtAbove + (fwTRC + fwVhp / BinaryResources.GetDouble(11)) * fwVhp * bheight) * A_Wt / fbw
            zCentroid = zbot + fb2
            Return fbw
        End Function

        ''' <summary>
        ''' Picks the top elevation by mode. ModeTopFromBottom example: bry 10, Thickness 2 and
        ''' TopElevation 3 give 10 + 2 + 3 = 15. An unknown mode returns Nothing, which a Double
        ''' receives as 0.
        ''' </summary>
        Public Function ReturnFillTopElevation(ByRef brx As Double, ByRef bry As Double) As Double
            Select Case ElevationMode
                Case FillZone.ModeTopFromInput
                    Return brx - BaseElevation
                Case FillZone.ModeTopFromBottom
                    Return Me.ReturnFillBotomElevation(bry) + TopElevation
                Case FillZone.ModeTopFixed
                    Return TopElevation
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Adds Thickness to the given elevation: Bry 10 and Thickness 2 give 12.
        ''' </summary>
        Public Function ReturnFillBotomElevation(ByRef Bry As Double) As Double
            Return Bry + Me.Thickness
        End Function

        ''' <summary>
        ''' Treats the height as zTOP - BaseElevation - (zbot + Thickness), the weight as unitweight
        ''' * height * area, and sets Cbase to the fill bottom plus height / GetDouble(11). Example:
        ''' zTOP 20, BaseElevation 2, zbot 10 and Thickness 3 give a height of 5; unitweight 24 and
        ''' area 4 then give 480. The height is not floored, so a top below the fill bottom gives a
        ''' negative weight.
        ''' </summary>
        Public Function ConcreteWeightAndCentroid(ByRef zTOP As Double, ByRef zbot As Double, ByRef unitweight As Double, ByRef Cbase As Double) As Double
            Dim AA_LocCentroidX, AA_LocCentroidY As Double
            Dim A_Wt As Double = AreaAndLocalCentroid(AA_LocCentroidX, AA_LocCentroidY)
            Dim totlh As Double = zTOP - Me.BaseElevation - (zbot + Me.Thickness)

            Cbase = zbot + Me.Thickness + totlh / BinaryResources.GetDouble(11)
            Return unitweight * totlh * A_Wt
        End Function

        ''' <summary>
        ''' Writes a wrapper element named SubFolderName with one Crowns_Panel_ELEV element per
        ''' zone, and leaves the Count attribute empty. Every zone gets the same ID, -1, converted
        ''' to "-1" for the String parameter, and ReadXMLlist does not read the i attribute.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef obXMLW As System.Xml.XmlWriter, ByRef NN As List(Of FillZone), ByRef SubFolderName As String)

            obXMLW.WriteStartElement(SubFolderName)
            obXMLW.WriteAttributeString("Count", "")

            Dim CC As Integer = -1
            For Each zone In NN
                zone.WriteToXML(obXMLW, CC)
            Next

            obXMLW.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Element names differ from the fields: Id goes to CrownBreadth, BaseElevation to
        ''' lowpointdepth, TopElevation to slopetanheight_FromPoint, ElevationMode to SlopeType and
        ''' Thickness to SlopeTransitionWidth. ReadXML must keep the same mapping. Numbers become
        ''' text by implicit conversion, which follows the current culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("Crowns_Panel_ELEV")
            w.WriteAttributeString("i", ID)

            w.WriteElementString("CrownBreadth", Me.Id)
            w.WriteElementString("lowpointdepth", BaseElevation)
            w.WriteElementString("slopetanheight_FromPoint", TopElevation)
            w.WriteElementString("SlopeType", ElevationMode)
            w.WriteElementString("SlopeTransitionWidth", Thickness)
            XmlStore.WriteDpointListToXML(w, Points, "NewVertexBoundarPoits", "dpoint")

            w.WriteEndElement()  'end profile
        End Sub

        ''' <summary>
        ''' Clears newlist first, then adds one zone per Crowns_Panel_ELEV child in document order;
        ''' other children are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef sender As System.Xml.XmlNode, ByRef newlist As List(Of FillZone))
            newlist.Clear()
            For Each thisnode As System.Xml.XmlNode In sender.ChildNodes
                Dim ExLinkS_NODENAME As String = thisnode.LocalName
                Select Case ExLinkS_NODENAME
                    Case "Crowns_Panel_ELEV"
                        Dim k As New FillZone
                        k.ReadXML(thisnode.ChildNodes)
                        newlist.Add(k)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Any field whose element is absent keeps its constructor default. InnerText is converted
        ''' implicitly using the current culture, so text written under a different decimal
        ''' separator can be misread or throw.
        ''' </summary>
        Public Sub ReadXML(ByRef k As System.Xml.XmlNodeList)
            For Each thisthisnode As System.Xml.XmlNode In k
                Dim ExLinkS_NODENAME As String = thisthisnode.LocalName
                Select Case ExLinkS_NODENAME
                    Case "CrownBreadth"
                        Me.Id = thisthisnode.InnerText
                    Case "lowpointdepth"
                        BaseElevation = thisthisnode.InnerText
                    Case "slopetanheight_FromPoint"
                        TopElevation = thisthisnode.InnerText
                    Case "SlopeType"
                        ElevationMode = thisthisnode.InnerText
                    Case "SlopeTransitionWidth"
                        Thickness = thisthisnode.InnerText
                    Case "NewVertexBoundarPoits"
                        XmlStore.ReadDpointListFromXML(thisthisnode, Points)
                End Select

            Next

        End Sub

        ''' <summary>
        ''' Multiplies Thickness, BaseElevation and every point by U.L, then, if asked, rounds them
        ''' to U.h decimals. TopElevation, Id and ElevationMode are left unchanged.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.Thickness *= U.L
            Me.BaseElevation *= U.L
            For Each pt In Points
                pt.X *= U.L
                pt.Y *= U.L
            Next
            If DoRound Then
                Thickness = Math.Round(Thickness, U.h)
                BaseElevation = Math.Round(BaseElevation, U.h)
                For Each pt In Points
                    pt.X = Math.Round(pt.X, U.h)
                    pt.Y = Math.Round(pt.Y, U.h)
                Next
            End If
        End Sub
    End Class

End Module
