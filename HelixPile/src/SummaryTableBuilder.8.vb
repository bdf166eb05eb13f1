Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Returns an empty string unless the first diaphragm uses fiber reinforcement. In that case it
    ''' returns ALF, the label "Fe3 = ", the steel modulus rounded to UT.Style + 1 decimals, and
    ''' UT.Solvent.
    ''' </summary>
    Public Function WallStringFiberReinforcement(ByRef Wall As WallDesign.Wall, ByRef UT As ProjectInfoHelper.ProjectInfo2) As String
        Dim Str As String = ""
        If Wall.Diaphragm(0).UseFiberReinforcement Then
            Str &= ALF & "Fe3 = " & Math.Round(Wall.Diaphragm(0).ElasticModulusSteel, UT.Style + 1) & UT.Solvent
        End If
        Return Str
    End Function

    ''' <summary>
    ''' Draws the boring selected by Bi.BoringIndex from QB. For a PDF it uses the table format,
    ''' placed from the first left-surface point of stage 0. On screen it draws only when the boring
    ''' lies inside the X range. Errors in either drawing call are swallowed.
    ''' </summary>
    Sub DrawMyBorings(ByRef A As Graphics, ByRef Offx As Integer, ByRef Offy As Integer, ByVal QB As List(Of BoringHelpers.Boring),
                      ByRef S As GraphDrawing2.GraphSettings, UT As ProjectInfoHelper.ProjectInfo2, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal H As Integer, ByRef Bi As DesignSection, ByRef Millimetric As Boolean, ByRef Cireinf As Integer, ByRef B1 As Drawing.Font, ByRef B2 As Drawing.Font, ByRef PDFCreating As Boolean, ByRef Rotate As Boolean, ByRef Layout As List(Of EarthPressure.SoilLayer2))
        Dim nb As Integer
        Dim n As Integer
        Dim xC0 As Integer

        n = QB.Count - 1
        nb = Bi.BoringIndex
        ' Rot starts as False and is passed to the table drawing. Its value is copied into Rotate
        ' at the end.
        Dim Rot As Boolean = 0
        If PDFCreating Then
            Try
                ' The horizontal pixel is X0 + (model X − Xmin) · XScale, so the reversed-axis
                ' flag is not applied here.
                xC0 = X0 + (Bi.Stages(0).LeftSurface(0).X - S.Xmin) * S.XScale
                SurfaceLineModule.DrawBoringSectionTableFormat(A, QB(nb), S, xC0, Y0, H, Bi, Millimetric, Cireinf, B1, B2, Rot, Layout)
            Catch ex As Exception
            End Try
        Else
            Try
                ' On screen, a boring whose X lies outside [Xmin, Xmax] is skipped completely.
                If QB(nb).X >= S.Xmin And QB(nb).X <= S.Xmax Then
                    xC0 = X0 + (QB(nb).X - S.Xmin) * S.XScale - BinaryResources.GetDouble(60)
                    SurfaceLineModule.DrawBoringSection(A, QB(nb), S, xC0, Y0, H, Bi, Millimetric, Cireinf, B1, B2, Layout)
                End If
            Catch ex As Exception
            End Try
        End If

        Dim ReferenceSlopeBoring As Integer = BinaryResources.GetInt(45)
        ' The Su graphs are drawn only when UnitConversions.HasUnsavedChanges is true. They take
        ' the boring's Layers(1).EL as their elevation. Unlike the calls above, this call is
        ' outside a Try, so its errors reach the caller.
        If UnitConversions.HasUnsavedChanges Then SupportDrawingModule.BoringSectionRenderer.DrawSuGraphs(A, UT, S.YScale, QB(Bi.BoringIndex).Layers(1).EL, X0, Y0, UnitConversions.LabelFont, UnitConversions.TitleFont, ReferenceSlopeBoring, S, Bi, BinaryResources.GetInt(37), CountryLookup.Project3D)
        Rotate = Rot
    End Sub

    ''' <summary>
    ''' Fills the soil under the ground profile QB.LeftSurface down to fillElevation, one column for
    ''' each pair of consecutive surface points. Each layer of boring b1 is coloured by Bi.Sleeves
    ''' at that layer's SoilTypeIndex. When fill is set, the colour takes alpha Tr.
    ''' </summary>
    Sub DrawLayers(ByRef A As Graphics, ByRef Offx As Integer, ByRef Offy As Integer, ByRef QB As StageListHelpers.StageSettings,
                   ByRef S As GraphDrawing2.GraphSettings, ByRef UT As ProjectInfoHelper.ProjectInfo2, ByVal X0 As Integer, ByVal Y0 As Integer, ByRef b1 As Integer, ByRef fill As Boolean,
                   ByRef Tr As Integer, ByRef outline As Boolean, ByRef fillElevation As Double, ByRef Bi As CountryLookup.ProjectModel)
        Dim nl, ho, ext As Integer
        Dim myp() As GraphDrawing2.DataPoint
        Dim i As Integer
        Dim m As Integer
        Dim Ho1 As Integer
        Dim xstart, ystart, xC, yC, xD2, yD2, xE, yE As Double
        Dim rotx1 As Integer
        Dim rotX0, rotX2 As Integer
        Dim elmin, elmax As Double
        Dim xstartAUX, ystartAUX, xendAUX, yendAUX As Integer
        Dim PenSuperStructure As System.Drawing.Pen
        Dim flagscale, flagScaleCenter As Integer
        Dim ELm As Double
        Dim B As New System.Drawing.Drawing2D.GraphicsPath
        Dim br As New SolidBrush(Color.Black)
        ext = b1
        ELm = fillElevation
        PenSuperStructure = New Pen(Color.Red)
        PenSuperStructure.Width = BinaryResources.GetFloat(1)
        ' These flags and starting values map model values to pixels as origin + (value − start) ·
        ' flag · scale, using the same convention as LoadCalculator.Draw.
        If Not S.ReverseXAxis Then
            flagscale = 1
            xstart = S.Xmin
        Else
            flagscale = -1
            xstart = S.Xmax
        End If

        If Not S.DrawCurve Then
            flagScaleCenter = 1
            ystart = S.Ymin
        Else
            flagScaleCenter = -1
            ystart = S.Ymax
        End If

        ho = QB.LeftSurface.GetUpperBound(0)
        ReDim myp(ho)
        For i = 0 To ho
            myp(i) = QB.LeftSurface(i)
        Next i
        ' Ho1 is the pixel row of the fill elevation. The layered branch below reuses it for each
        ' layer's upper boundary.
        Ho1 = Y0 + (ELm - ystart) * flagScaleCenter * S.YScale
        nl = Bi.Borings(ext).Nlayers()
        ' When the boring has no layers, each column is closed as the surface segment, down the
        ' right edge to Ho1, back across, and up the left edge. Every column takes the colour of
        ' Layers(0)'s soil type.
        If nl = 0 Then
            For i = 0 To ho - 1
                nl = Bi.Borings(ext).Nlayers()
                If nl = 0 Then
                    xstartAUX = X0 + (myp(i).X - xstart) * flagscale * S.XScale
                    ystartAUX = Y0 + (myp(i).Y - ystart) * flagScaleCenter * S.YScale
                    xendAUX = X0 + (myp(i + 1).X - xstart) * flagscale * S.XScale
                    yendAUX = Y0 + (myp(i + 1).Y - ystart) * flagScaleCenter * S.YScale
                    B.AddLine(xstartAUX, ystartAUX, xendAUX, yendAUX)
                    B.AddLine(xendAUX, yendAUX, xendAUX, Ho1)
                    B.AddLine(xendAUX, Ho1, xstartAUX, Ho1)
                    B.AddLine(xstartAUX, Ho1, xstartAUX, ystartAUX)
                    br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(nl).SoilTypeIndex).Color
                    If fill Then
                        br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                    End If
                    A.FillPath(br, B)
                    ' The path is reset after each fill so the next column starts empty.
                    B.Reset()
                End If
            Next i
        End If

        B.Reset()
        ' In the layered case, xC and yC hold the model X of the segment's start and end, and xE
        ' and yE hold their elevations.
        If nl > 0 Then
            ho = myp.GetUpperBound(0)
            For m = 0 To ho - 1
                xC = myp(m).X
                yC = myp(m + 1).X
                xE = myp(m).Y
                yE = myp(m + 1).Y
                xstartAUX = X0 + (xC - xstart) * flagscale * S.XScale
                ystartAUX = Y0 + (xE - ystart) * flagScaleCenter * S.YScale
                xendAUX = X0 + (yC - xstart) * flagscale * S.XScale
                yendAUX = Y0 + (yE - ystart) * flagScaleCenter * S.YScale
                ' Only segments that advance in model X are filled; vertical or backward steps
                ' draw nothing.
                If xC < yC Then
                    ' The tests treat EL(j) as the layer's upper boundary and EL(j+1) as its lower
                    ' one, both raised to at least fillElevation. The last layer runs down to
                    ' fillElevation itself.
                    For j = 1 To nl
                        elmin = Bi.Borings(ext).EL(j)
                        elmin = Math.Max(elmin, fillElevation)
                        If j + 1 <= nl Then
                            elmax = Bi.Borings(ext).EL(j + 1)
                            elmax = Math.Max(elmax, fillElevation)
                        Else
                            elmax = fillElevation
                        End If
                        Ho1 = Y0 + (elmin - ystart) * flagScaleCenter * S.YScale
                        rotx1 = Y0 + (elmax - ystart) * flagScaleCenter * S.YScale
                        ' The layer top lies at or below both surface ends, so the layer fills a
                        ' full rectangle. For example, with xE = 10, yE = 12 and elmin = 8, both
                        ' tests pass.
                        If elmin <= xE And elmin <= yE Then
                            B.AddLine(xstartAUX, Ho1, xendAUX, Ho1)
                            B.AddLine(xendAUX, Ho1, xendAUX, rotx1)
                            B.AddLine(xendAUX, rotx1, xstartAUX, rotx1)
                            B.AddLine(xstartAUX, rotx1, xstartAUX, Ho1)
                            br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                            If fill Then
                                br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                            End If
                            A.FillPath(br, B)
                            B.Reset()
                        End If
                        ' For a rising surface segment, Find_VALinBetweenX supplies the model X
                        ' where a boundary meets the segment. That X becomes the polygon corner on
                        ' that boundary's row.
                        If yE > xE Then
                            If elmin <= yE And elmin > xE And elmax < xE Then
                                xD2 = GeometryHelpers.Find_VALinBetweenX(elmin, xE, xC, yE, yC)
                                rotX0 = X0 + (xD2 - xstart) * flagscale * S.XScale
                                B.AddLine(xstartAUX, ystartAUX, rotX0, Ho1)
                                B.AddLine(rotX0, Ho1, xendAUX, Ho1)
                                B.AddLine(xendAUX, Ho1, xendAUX, rotx1)
                                B.AddLine(xendAUX, rotx1, xstartAUX, rotx1)
                                B.AddLine(xstartAUX, rotx1, xstartAUX, Ho1)
                                br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                                If fill Then
                                    br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                End If
                                A.FillPath(br, B)
                                B.Reset()
                            End If
                            ' Both boundaries cross the rising segment, so the polygon is bounded
                            ' by the two crossing points and the right edge.
                            If elmin < yE And elmin > xE And elmax >= xE And elmax <= yE Then
                                xD2 = GeometryHelpers.Find_VALinBetweenX(elmin, xE, xC, yE, yC)
                                rotX0 = X0 + (xD2 - xstart) * flagscale * S.XScale
                                yD2 = GeometryHelpers.Find_VALinBetweenX(elmax, xE, xC, yE, yC)
                                rotX2 = X0 + (yD2 - xstart) * flagscale * S.XScale
                                B.AddLine(rotX2, rotx1, rotX0, Ho1)
                                B.AddLine(rotX0, Ho1, xendAUX, Ho1)
                                B.AddLine(xendAUX, Ho1, xendAUX, rotx1)
                                B.AddLine(xendAUX, rotx1, rotX2, rotx1)
                                br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                                If fill Then
                                    br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                End If
                                A.FillPath(br, B)
                                B.Reset()
                            End If
                            ' The layer top is above the right end, but its bottom crosses the
                            ' segment. The polygon runs from the lower crossing up the surface to
                            ' the right end.
                            If elmin >= yE And elmax >= xE And elmax < yE Then
                                yD2 = GeometryHelpers.Find_VALinBetweenX(elmax, xE, xC, yE, yC)
                                rotX2 = X0 + (yD2 - xstart) * flagscale * S.XScale
                                B.AddLine(rotX2, rotx1, xendAUX, yendAUX)
                                B.AddLine(xendAUX, yendAUX, xendAUX, rotx1)
                                B.AddLine(xendAUX, rotx1, rotX2, rotx1)
                                br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                                If fill Then
                                    br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                End If
                                A.FillPath(br, B)
                                B.Reset()
                            End If
                            ' Only for the first layer: the wedge of surface above the top of
                            ' layer 1 is filled with the colour of Sleeves(0).
                            If j = 1 Then
                                If elmin >= xE And elmin < yE Then
                                    xD2 = GeometryHelpers.Find_VALinBetweenX(elmin, xE, xC, yE, yC)
                                    rotX0 = X0 + (xD2 - xstart) * flagscale * S.XScale
                                    B.AddLine(rotX0, Ho1, xendAUX, yendAUX)
                                    B.AddLine(xendAUX, yendAUX, xendAUX, Ho1)
                                    B.AddLine(xendAUX, Ho1, rotX0, Ho1)
                                    br.Color = Bi.Sleeves(0).Color
                                    If fill Then
                                        br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                    End If
                                    A.FillPath(br, B)
                                    B.Reset()
                                End If
                            End If
                        End If

                        ' The surface segment lies entirely inside this layer, so the polygon
                        ' follows the surface itself down to the layer bottom.
                        If elmin > xE And elmin > yE And elmax <= yE And elmax <= xE Then
                            B.AddLine(xstartAUX, ystartAUX, xendAUX, yendAUX)
                            B.AddLine(xendAUX, yendAUX, xendAUX, rotx1)
                            B.AddLine(xendAUX, rotx1, xstartAUX, rotx1)
                            B.AddLine(xstartAUX, rotx1, xstartAUX, ystartAUX)
                            br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                            If fill Then
                                br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                            End If
                            A.FillPath(br, B)
                            B.Reset()
                        End If

                        ' These are the same cases for a falling segment, with the wedges and
                        ' crossing points taken from the left end instead.
                        If yE < xE Then
                            If elmin <= xE And elmin > yE And elmax < yE Then
                                xD2 = GeometryHelpers.Find_VALinBetweenX(elmin, xE, xC, yE, yC)
                                rotX0 = X0 + (xD2 - xstart) * flagscale * S.XScale
                                B.AddLine(xstartAUX, Ho1, rotX0, Ho1)
                                B.AddLine(rotX0, Ho1, xendAUX, yendAUX)
                                B.AddLine(xendAUX, yendAUX, xendAUX, rotx1)
                                B.AddLine(xendAUX, rotx1, xstartAUX, rotx1)
                                B.AddLine(xstartAUX, rotx1, xstartAUX, Ho1)
                                br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                                If fill Then
                                    br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                End If
                                A.FillPath(br, B)
                                B.Reset()
                            End If
                            If elmin < xE And elmin > yE And elmax >= yE And elmax <= xE Then
                                xD2 = GeometryHelpers.Find_VALinBetweenX(elmin, xE, xC, yE, yC)
                                rotX0 = X0 + (xD2 - xstart) * flagscale * S.XScale
                                yD2 = GeometryHelpers.Find_VALinBetweenX(elmax, xE, xC, yE, yC)
                                rotX2 = X0 + (yD2 - xstart) * flagscale * S.XScale
                                B.AddLine(xstartAUX, Ho1, rotX0, Ho1)
                                B.AddLine(rotX0, Ho1, rotX2, rotx1)
                                B.AddLine(rotX2, rotx1, xstartAUX, rotx1)
                                B.AddLine(xstartAUX, rotx1, xstartAUX, Ho1)
                                br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                                If fill Then
                                    br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                End If
                                A.FillPath(br, B)
                                B.Reset()
                            End If
                            If elmin >= xE And elmax >= yE And elmax < xE Then
                                yD2 = GeometryHelpers.Find_VALinBetweenX(elmax, xE, xC, yE, yC)
                                rotX2 = X0 + (yD2 - xstart) * flagscale * S.XScale
                                B.AddLine(xstartAUX, ystartAUX, rotX2, rotx1)
                                B.AddLine(rotX2, rotx1, xstartAUX, rotx1)
                                B.AddLine(xstartAUX, rotx1, xstartAUX, ystartAUX)
                                br.Color = Bi.Sleeves(Bi.Borings(ext).Layers(j).SoilTypeIndex).Color
                                If fill Then
                                    br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                End If
                                A.FillPath(br, B)
                                B.Reset()

                            End If
                            ' For the first layer on a falling segment, the wedge above the layer
                            ' top next to the left end takes the colour of Sleeves(0).
                            If j = 1 Then
                                If elmin >= yE And elmin < xE Then
                                    xD2 = GeometryHelpers.Find_VALinBetweenX(elmin, xE, xC, yE, yC)
                                    rotX0 = X0 + (xD2 - xstart) * flagscale * S.XScale
                                    B.AddLine(xstartAUX, ystartAUX, rotX0, Ho1)
                                    B.AddLine(rotX0, Ho1, xstartAUX, Ho1)
                                    B.AddLine(xstartAUX, Ho1, xstartAUX, ystartAUX)
                                    br.Color = Bi.Sleeves(0).Color
                                    If fill Then
                                        br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                                    End If
                                    A.FillPath(br, B)
                                    B.Reset()
                                End If
                            End If
                        End If

                        ' The top of the first layer is below both ends, so the whole strip from
                        ' the surface down to it takes the colour of Sleeves(0).
                        If elmin < xE And elmin < yE And j = 1 Then
                            B.AddLine(xstartAUX, ystartAUX, xendAUX, yendAUX)
                            B.AddLine(xendAUX, yendAUX, xendAUX, Ho1)
                            B.AddLine(xendAUX, Ho1, xstartAUX, Ho1)
                            B.AddLine(xstartAUX, Ho1, xstartAUX, ystartAUX)
                            br.Color = Bi.Sleeves(0).Color
                            If fill Then
                                br.Color = Color.FromArgb(Tr, br.Color.R, br.Color.G, br.Color.B)
                            End If
                            A.FillPath(br, B)
                            B.Reset()
                        End If

                    Next j
                End If
            Next m
        End If

    End Sub

    ''' <summary>
    ''' Copies the series X and Z values into new arrays and passes them to DrawDataSeries. m is the
    ''' upper index rather than the count, so a series of 5 points passes m = 4.
    ''' </summary>
    Sub DrawLayerSurface(ByRef A As Object, ByRef Scolorfilling As SurfaceLineModule.LabelSeries, ByRef S As GraphDrawing2.GraphSettings, ByVal UT As ProjectInfoHelper.ProjectInfo2, ByVal X0 As Integer, ByVal Y0 As Integer, ByRef Bi As DesignSection, ByRef b2 As System.Drawing.Font)
        Dim i As Integer
        Dim m As Integer
        Dim Xc(), Yc() As Double

        m = Scolorfilling.ValuesX.GetUpperBound(0)
        ReDim Xc(m), Yc(m)
        For i = 0 To m
            Xc(i) = Scolorfilling.ValuesX(i)
            Yc(i) = Scolorfilling.ValuesZ(i)
        Next i
        GraphDrawing2.DrawDataSeries(A, X0, Y0, Bi.SoilLayers(0), Bi.GroundProfile, Xc, Yc, m, b2)
    End Sub

End Module
