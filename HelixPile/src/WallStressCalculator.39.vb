Partial Module WallStressCalculator
    Partial Public Class WallData

#Region "Read Write"

        ''' <summary>
        ''' Fills one outline segment from its XML child elements, matching each by local name, so
        ''' their order does not matter and elements with other names are skipped. Per-point fields
        ''' are read from the element itself, while the two-dimensional tables (sy through qy) are
        ''' handed the element's child nodes. ds is passed ByRef so the caller's variable receives
        ''' the values even if RtLine is a value type.
        ''' </summary>
        Public Shared Sub ReadXMLrtLine(ByRef ReadNodes As Xml.XmlNodeList, ByRef ds As SectionGeometry.RtLine)

            For Each choice As Xml.XmlNode In ReadNodes

                Select Case choice.LocalName

                    Case "DisplayMidSurface"
                        ' CInt rounds a fractional text to an integer and throws on text that is
                        ' not numeric, which ends the whole read.
                        ds.np = CInt(choice.InnerText)
                    Case "xp"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.xp)
                    Case "yp"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.yp)
                    Case "an"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.an)
                    Case "xDir"
                        Call XmlStore.ReadIntegerArrayFromXML(choice, ds.xDir)
                    Case "yDir"
                        Call XmlStore.ReadIntegerArrayFromXML(choice, ds.yDir)
                    Case "IsAtBot"
                        Call XmlStore.ReadBooleanArrayFromXML(choice, ds.IsAtBot)
                    Case "IsKey"
                        Call XmlStore.ReadBooleanArrayFromXML(choice, ds.IsKey)
                    Case "EurI"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.EurI)
                    Case "EurJ"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.EurJ)
                    Case "ecc"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.ecc)
                    Case "ci"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.ci)
                    Case "cj"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.cj)
                    Case "fri"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.fri)
                    Case "frj"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.frj)
                    Case "sy"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.sy)
                    Case "sxi"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.sxi)
                    Case "sxj"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.sxj)
                    Case "st"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.st)
                    Case "sve"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.sve)
                    Case "svt"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.svt)
                    Case "sveb"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.sveb)
                    Case "up"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.up)
                    Case "uWave"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.uWave)
                    Case "uFlow"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.uFlow)
                    Case "EQx"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.EQx)
                    Case "EQy"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.EQy)
                    Case "QLx"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.QLx)
                    Case "QLy"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.QLy)
                    Case "qx"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.qx)
                    Case "qy"
                        Call XmlStore.ReadDouble2ArrayXML(choice.ChildNodes, ds.qy)
                    Case "SoilType"
                        Call XmlStore.ReadIntegerArrayFromXML(choice, ds.SoilType)
                    Case "gd"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.gd)
                    Case "gt"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.gt)
                    Case "Kx"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.Kx)
                    Case "v"
                        Call XmlStore.ReadDoubleArrayFromXML(choice, ds.v)

                End Select

            Next

        End Sub

#End Region

#Region "Gen Piles"
        ''' <summary>
        ''' Regenerates plate positions for every helical pile, index 0 included, unlike the other
        ''' pile loops here, which start at 1; non-helical piles are left as they are.
        ''' </summary>
        Public Sub UpdatePlatePositions(ByRef MyNodes() As MOD_Helical.Helical_Anchor)

            For Each pile In Me.FootingPiles
                If pile.Element.IsHelical Then
                    pile.Element.MyPile.GeneratePlatePositions(True, MyNodes)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Appends a new pile whose name number is the current count plus 2, so with three piles
        ''' present the new one is "Pile 5". With more than one existing pile, the last pile's Copy
        ''' is called with the new pile and the name is set again afterwards so the new pile keeps
        ''' its own number. With exactly one existing pile a default single section is built
        ''' instead, and with none the new pile keeps its constructor values.
        ''' </summary>
        Public Sub AddPile(ByRef MyApp As CountryLookup.ProjectModel, ByRef nstage As Integer)

            Dim pi As New FootingModule.FootingPile
            Dim FootingPiles_IDX As Integer = Me.FootingPiles.Count - 1

            pi.Element.MyPile.Name = String.Concat("Pile ", FootingPiles_IDX + 3)
            pi.Element.MyPile.Type = 0 ' αλλιώς στην προέλαση δεν έχουμε πασσάλους αλλά έχουμε αύξηση φορτίου κατά 0
            pi.Element.MyPile.GeneralType = 1
            pi.Element.MyPile.Angle = 0
            If Me.FootingPiles.Count > 1 Then
                Me.FootingPiles(FootingPiles_IDX).Copy(pi)
                pi.Element.MyPile.Name = String.Concat("Pile ", FootingPiles_IDX + 3)
            ElseIf Me.FootingPiles.Count = 1 Then
                ' The default length is 20; a positive UnitSystem converts it to feet, giving 20 ×
                ' 3.28084 = 65.6168.
                Dim NEWlength = 20.0
                If MyApp.GeneralInfo.UnitSystem > 0 Then NEWlength = NEWlength * 3.28084
                Dim dum = New HelixPile.Lsection(NEWlength, 1)
                dum.Increment = NEWlength
                pi.Element.MyPile.Li.Add(dum)
                pi.Element.MyPile.Lfix = NEWlength
                ' Stage arrays are sized for nstage before IsActive is set to 0 through
                ' ArraySetVal, so the default pile starts with its one 20-unit section fixed over
                ' the full length.
                pi.Element.MyPile.Redim_InputDataNstages(nstage, 1)
                Call ArraySetVal(pi.Element.MyPile.IsActive, 0)
            End If
            ' The detailed section is rebuilt in every branch before the pile joins the list.
            pi.ResetDetailedSection(MyApp)
            Me.FootingPiles.Add(pi)

        End Sub
        ''' <summary>
        ''' Places piles from index 1 on at the given origin: each stored local offset is copied,
        ''' rotated about (0, 0) by gamma degrees when gamma is non-zero, and added to X and Y,
        ''' while every pile gets the same Z. Rotating the copies xx and yy leaves localX and localY
        ''' unchanged, so repeated calls with different angles do not accumulate.
        ''' </summary>
        Public Sub ResetPileXYZ(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef MyApp As CountryLookup.ProjectModel, Optional ByVal gamma As Double = 0.0)

            If Me.FootingPiles.Count = 0 Then Exit Sub

            For i = 1 To Me.FootingPiles.Count - 1
                Dim ga = ToRadians(gamma)
                Dim xx = Me.FootingPiles(i).localX
                Dim yy = Me.FootingPiles(i).localY
                If gamma <> 0.0 Then Call GeometryHelpers.Rotate_Coordinates(xx, yy, 0.0, 0.0, ga)
                Me.FootingPiles(i).Element.MyPile.X = X + xx
                Me.FootingPiles(i).Element.MyPile.Y = Y + yy
                Me.FootingPiles(i).Element.MyPile.Z = Z
                ' An exception from rebuilding one pile's detailed section is discarded, so the
                ' remaining piles are still positioned and rebuilt.
                Try
                    Me.FootingPiles(i).ResetDetailedSection(MyApp)
                Catch ex As Exception

                End Try
            Next

        End Sub
        ''' <summary>
        ''' Rebuilds detailed sections from index 1 on without moving the piles; unlike
        ''' ResetPileXYZ, an exception here reaches the caller and stops the loop.
        ''' </summary>
        Public Sub ResetPileDetailedSection(ByRef MyApp As CountryLookup.ProjectModel)
            For i = 1 To Me.FootingPiles.Count - 1
                Me.FootingPiles(i).ResetDetailedSection(MyApp)
            Next
        End Sub

#End Region
#Region "DrawPile"
        ''' <summary>
        ''' Draws in side view only the piles from index 1 on whose Element.Y lies in the inclusive
        ''' range min to max, passing the fixed arguments 1 and False to each DrawSide call.
        ''' </summary>
        Public Sub DrawSideViewPiles(ByRef g As Graphics, ByRef MyView As GraphDrawing2.GraphSettings, ByVal FirstIndex As Integer, ByVal XO As Double, ByVal YO As Double,
                        ByRef MyScale As ProjectInfoHelper.ProjectInfo2, ByRef MyStoreys As List(Of Object), ByRef MyNodes() As MOD_Helical.Helical_Anchor, ByVal DisplayMid As Boolean, ByRef JS As Integer, ByRef MyFont As Font,
                                            ByRef Dimmension As Integer, ByRef min As Double, ByRef max As Double)


            For i = 1 To Me.FootingPiles.Count - 1
                If Me.FootingPiles(i).Element.Y >= min And Me.FootingPiles(i).Element.Y <= max Then
                    Call Me.FootingPiles(i).DrawSide(g, MyView, FirstIndex, XO, YO, MyScale, MyStoreys, MyNodes, DisplayMid, JS, MyFont, Dimmension, 1, False)
                End If
            Next

        End Sub
#End Region

        ''' <summary>
        ''' Returns the largest StressCheckMax over junctions 1 to the upper bound; the running
        ''' value starts at 0, so an array with only index 0, or with all checks negative, yields 0.
        ''' The GEO and STR variants below follow the same rule for their own fields.
        ''' </summary>
        Public Function ReturnMaxPileCheck() As Double
            ReturnMaxPileCheck = 0
            For i = 1 To Me.Analysis.Junctions.GetUpperBound(0)
                ReturnMaxPileCheck = Math.Max(ReturnMaxPileCheck, Me.Analysis.Junctions(i).StressCheckMax)
            Next
        End Function
        Public Function ReturnMaxPileCheckGEO() As Double
            ReturnMaxPileCheckGEO = 0
            For i = 1 To Me.Analysis.Junctions.GetUpperBound(0)
                ReturnMaxPileCheckGEO = Math.Max(ReturnMaxPileCheckGEO, Me.Analysis.Junctions(i).StressCheckMaxGEO)
            Next
        End Function
        Public Function ReturnMaxPileCheckSTR() As Double
            ReturnMaxPileCheckSTR = 0
            For i = 1 To Me.Analysis.Junctions.GetUpperBound(0)
                ReturnMaxPileCheckSTR = Math.Max(ReturnMaxPileCheckSTR, Me.Analysis.Junctions(i).StressCheckMaxSTR)
            Next
        End Function

        ''' <summary>
        ''' Draws the plan in three layers: the base footprint as a rectangle from XO - Xs to that
        ''' point plus ReturnWallBase(0.0) in x and AbutmentWidth centred on YO in y, rotated about
        ''' (XO, YO) by gamma; then the infill zones; then the piles and their names. The footprint
        ''' and zones are drawn even when there are no piles.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As Graphics, ByRef MyView As GraphDrawing2.GraphSettings, ByRef XC As Integer, ByRef YC As Integer, ByRef scale_ As Integer,
                                                ByRef XO As Double, ByRef YO As Double, ByRef gamma As Double, ByRef MyScale As ProjectInfoHelper.ProjectInfo2, ByRef Mall As CountryLookup.ProjectModel)

            Dim zerox(14), zeroy(14) As Double
            zerox(1) = XO - Me.Xs
            zerox(0) = zerox(1) + Me.ReturnWallBase(0.0)
            zerox(3) = zerox(0)
            zerox(2) = zerox(1)
            zeroy(1) = YO - Me.AbutmentWidth / 2
            zeroy(0) = zeroy(1)
            zeroy(3) = YO + Me.AbutmentWidth / 2
            zeroy(2) = zeroy(3)
            If gamma <> 0.0 Then Call Rotate_CoordinatesMult(zerox, zeroy, XO, YO, gamma)
            Call DrawFillPath(g, zerox, zeroy, MyView, YC, scale_, Brushes.LightGray, Pens.Black)

            Call DrawInfillZonePlan(g, MyView, XC, YC, scale_, XO, YO, gamma, MyScale, Mall.Sleeves)

            If Me.FootingPiles.Count = 0 Then Exit Sub
            Dim k = Me.FootingPiles.Count - 1
            Dim xg(k), yg(k) As Double
            ' Label positions for piles from index 1 on are offset by the origin and rotated about
            ' it by the same gamma as the footprint.
            For i = 1 To k
                xg(i) = Me.FootingPiles(i).localX + XO
                yg(i) = Me.FootingPiles(i).localY + YO
            Next
            If gamma <> 0.0 Then Call Rotate_CoordinatesMult(xg, yg, XO, YO, gamma)
            For i = 1 To k
                Me.FootingPiles(i).Draw(g, MyView, XC, YC, scale_, MyScale, gamma)
            Next


            Dim aaa As String
            Dim aaXplot, aaYplot As Integer
            For i = 1 To k
                ' Each name is placed 90 pixels left of and above the computed position.
                aaXplot = CInt(YC + (xg(i) - MyView.Xmin) * MyView.XScale) - 3 * 30
                aaYplot = CInt(scale_ + (MyView.Ymax - yg(i)) * MyView.YScale) - 3 * 30
                aaa = Me.FootingPiles(i).Element.MyPile.Name
                g.DrawString(aaa, LabelFont, Brushes.Black, aaXplot, aaYplot)
            Next

        End Sub
        ''' <summary>
        ''' Fills each infill zone that has points as a polygon in the colour of the soil table
        ''' entry at index zone.Id, so that Id must be a valid index into MyTables. Points from
        ''' index 1 on are offset by the origin and rotated about it by gamma, as in DrawPlan.
        ''' </summary>
        Public Sub DrawInfillZonePlan(ByRef g As Graphics, ByRef MyView As GraphDrawing2.GraphSettings, ByRef XC As Integer, ByRef YC As Integer, ByRef scale_ As Integer,
                                                ByRef XO As Double, ByRef YO As Double, ByRef gamma As Double, ByRef MyScale As ProjectInfoHelper.ProjectInfo2, ByRef MyTables As List(Of EarthPressure.SoilLayer2))

            For Each zone In Me.InfillZones
                If zone.Points.Count > 0 Then
                    Dim k = zone.Points.Count - 1
                    Dim xg(k), yg(k) As Double
                    For i = 1 To k
                        xg(i) = zone.Points(i).X + XO
                        yg(i) = zone.Points(i).Y + YO
                    Next
                    If gamma <> 0.0 Then Call Rotate_CoordinatesMult(xg, yg, XO, YO, gamma)
                    Dim ColorB As New SolidBrush(MyTables(zone.Id).Color)
                    Call DrawFillPath(g, xg, yg, MyView, YC, scale_, ColorB, Pens.Black)
                End If
            Next


        End Sub
        ''' <summary>
        ''' Finds the stage with the largest StressCheck over junctions from index 1 and stages 1 to
        ''' the Fx upper bound, builds the summary table for that stage and returns its index
        ''' through StageID. Because MaxSF starts at 0 and the test is strict, only positive checks
        ''' count and the first stage reaching a tie wins; when none is positive the result is
        ''' Nothing and StageID is left unchanged.
        ''' </summary>
        Public Function GeneratePileSummaryTableAllStages(ByRef StageID As Integer, ByRef MyNodes() As MOD_Helical.Helical_Anchor, ByRef MyStoreys As List(Of Object), ByRef Msolve As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim ii As Integer = -1
            Dim MaxSF As Double
            For i = 1 To Me.Analysis.Junctions.GetUpperBound(0)
                For j = 1 To Me.Analysis.Junctions(i).Fx.GetUpperBound(0)
                    If Me.Analysis.Junctions(i).StressCheck(j) > MaxSF Then
                        MaxSF = Me.Analysis.Junctions(i).StressCheck(j)
                        ii = j
                    End If
                Next
            Next
            If ii < 1 Then
                GeneratePileSummaryTableAllStages = Nothing
            Else
                StageID = ii
                GeneratePileSummaryTableAllStages = Me.GeneratePileSummaryTable(ii, MyNodes, MyStoreys, Msolve)
            End If
        End Function


    End Class

End Module
