''' <summary>
''' Draws hover feedback over plotted pile result tracks: when the pointer is over a series, its
''' path is redrawn in a highlight color and a cross mark with the nearest value is added.
''' PileResultTracks_DetectDraw first checks that the pile, its stage and the first anchor at that
''' index are ready, then calls the module-wide SharedPlots. TrackPlotSet keeps one GraphSeries per
''' result quantity. Its SetFrom methods turn a pile's stored results into screen paths, and its
''' detect methods read those paths back, so a series must be filled before hover checks use it.
''' Pane flags from UnitConversions.MemberFlags select which series take part.
''' </summary>
Module PileResultDrawing

    ''' <summary>
    ''' One shared instance serves every caller of this module. The SetFrom calls last made for any
    ''' pile and stage therefore decide what later hover checks find.
    ''' </summary>
    Public SharedPlots As New TrackPlotSet

    ''' <summary>
    ''' Runs only when the pile, the given stage and the first anchor for that stage are all
    ''' flagged; otherwise nothing is drawn. Highlighting runs before the value tracker, so the
    ''' cross and label land on top of the highlighted path.
    ''' </summary>
    Public Sub PileResultTracks_DetectDraw(ByRef g As Graphics, ByRef pile As SummaryTableBuilder.DesignSection, ByRef PileIndex As Int32, ByRef MX As Int32, ByRef MY As Int32)
        If pile.IsCalculated Then
            If pile.Stages(PileIndex).IsCalculated Then
                If pile.Anchors3(0).IsActive(PileIndex) Then
                    SharedPlots.DetectAndDrawPaths(g, UnitConversions.MemberFlags, MX, MY, pile)
                    SharedPlots.DetectDrawValueTracker(g, UnitConversions.MemberFlags, MX, MY, pile)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds the plotted series and their hit testing. SetFromUwave and SetFromUFlow write into
    ''' HorizontalShear, the same series SetFromHreaction fills, so whichever of the three ran last
    ''' is what pane 0 shows.
    ''' </summary>
    Public Class TrackPlotSet

        ''' <summary>
        ''' Series labels come from TextDecoder. The constructor replaces most of these instances
        ''' again.
        ''' </summary>
        Public Torque As New GraphSeries(TextDecoder.Decode("", 62608))
        Public Moment As New GraphSeries(TextDecoder.Decode("", 61139))
        Public Shear As New GraphSeries(TextDecoder.Decode("", 59486))
        Public Pile As New GraphSeries(TextDecoder.Decode("", 60295))
        Public DeflectionX As New GraphSeries(TextDecoder.Decode("", 62666))
        Public HorizontalShear As New GraphSeries(TextDecoder.Decode("", 60795))
        Public UFlow As New GraphSeries(TextDecoder.Decode("", 63495))
        Public Curve As New GraphSeries(TextDecoder.Decode("", 61505))
        Public DeflectionY As New GraphSeries(TextDecoder.Decode("", 63218))
        Public Geo As New GraphSeries(TextDecoder.Decode("", 58295))
        Public GeoUlt As New GraphSeries(TextDecoder.Decode("", 58106))
        Public SideShear As New GraphSeries(TextDecoder.Decode("", 63561))
        Public uWave As New GraphSeries(TextDecoder.Decode("", 60414))

        ''' <summary>
        ''' Recreates nine series. Torque, Geo, GeoUlt and uWave keep the instances made by their
        ''' field initializers.
        ''' </summary>
        Public Sub New()
            Moment = New GraphSeries(TextDecoder.Decode("", 61139))
            Shear = New GraphSeries(TextDecoder.Decode("", 59486))
            Pile = New GraphSeries(TextDecoder.Decode("", 60295))
            DeflectionX = New GraphSeries(TextDecoder.Decode("", 62666))
            HorizontalShear = New GraphSeries(TextDecoder.Decode("", 60795))
            UFlow = New GraphSeries(TextDecoder.Decode("", 63495))
            Curve = New GraphSeries(TextDecoder.Decode("", 61505))
            DeflectionY = New GraphSeries(TextDecoder.Decode("", 63218))
            SideShear = New GraphSeries(TextDecoder.Decode("", 59040))
        End Sub

        ''' <summary>
        ''' Fills HorizontalShear with each stress point's HReaction_XX for stage_i, placed along
        ''' that stage's X and Z coordinates.
        ''' </summary>
        Public Sub SetFromHreaction(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)

            ' Recreating a missing series and giving it an empty PathShape ensures the later graph
            ' call has a Path to write into. The same guard opens every SetFrom method.
            If HorizontalShear Is Nothing Then HorizontalShear = New GraphSeries("Horizontal Reaction")
            If Me.HorizontalShear.Geometry Is Nothing Then Me.HorizontalShear.Geometry = New PathShape(0, 0, 0, 0)

            ' The point count follows the Z array, so the stage's PYpileRES needs at least as many
            ' entries. With a Z upper bound of 3, four reactions are read.
            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim PileRed(nLayers) As Double
            For i = 0 To nLayers

                PileRed(i) = PileResult.MyRes.StressPoints(stage_i).PYpileRES(i).HReaction_XX

            Next


            ' The fixed 2 passed here is the same value DetectDrawValueTracker later passes to
            ' Return_IndexAtPixelXY for this series.
            HorizontalShear.SetFromRotatedGraph(HorizontalShear.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, PileRed)

        End Sub


        ''' <summary>
        ''' Plots the top and bottom moments of each stress point as two parallel arrays, both
        ''' indexed like the stage's Z array.
        ''' </summary>
        Public Sub SetFromMoment(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)
            If Moment Is Nothing Then Moment = New GraphSeries("Moment")
            If Me.Moment.Geometry Is Nothing Then Me.Moment.Geometry = New PathShape(0, 0, 0, 0)


            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim MTOP_XX(nLayers), MBOT_XX(nLayers) As Double
            For i = 0 To nLayers

                MTOP_XX(i) = PileResult.MyRes.StressPoints(stage_i).PYpileRES(i).MTOP_XX
                MBOT_XX(i) = PileResult.MyRes.StressPoints(stage_i).PYpileRES(i).MBOT_XX


            Next

            Moment.SetFromRotatedGraph(Moment.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, MTOP_XX, MBOT_XX)

        End Sub

        ''' <summary>
        ''' Same pattern as SetFromMoment, using the VTOP_XX and VBOT_XX shears.
        ''' </summary>
        Public Sub SetFromShear(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)
            If Me.Shear Is Nothing Then Me.Shear = New GraphSeries("Moment")
            If Me.Shear.Geometry Is Nothing Then Me.Shear.Geometry = New PathShape(0, 0, 0, 0)


            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim VTOP_XX(nLayers), VBOT_XX(nLayers) As Double
            For i = 0 To nLayers

                VTOP_XX(i) = PileResult.MyRes.StressPoints(stage_i).PYpileRES(i).VTOP_XX
                VBOT_XX(i) = PileResult.MyRes.StressPoints(stage_i).PYpileRES(i).VBOT_XX


            Next

            Me.Shear.SetFromRotatedGraph(Me.Shear.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, VTOP_XX, VBOT_XX)

        End Sub

        ''' <summary>
        ''' Plots each stress point's DX for the stage along the pile's X and Z coordinates.
        ''' </summary>
        Public Sub SetFromDX(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)
            If DeflectionX Is Nothing Then DeflectionX = New GraphSeries("Displacement in X direction")
            If Me.DeflectionX.Geometry Is Nothing Then Me.DeflectionX.Geometry = New PathShape(0, 0, 0, 0)

            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim PileRed(nLayers) As Double
            For i = 0 To nLayers

                PileRed(i) = PileResult.MyRes.StressPoints(stage_i).PYpileRES(i).DX

            Next


            Me.DeflectionX.SetFromRotatedGraph(Me.DeflectionX.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, PileRed)

        End Sub


        ''' <summary>
        ''' Plots a depth distribution taken from MyRes rather than from a stage's stress points.
        ''' Plus chooses FdepthTEN over FdepthCOMP.
        ''' </summary>
        Public Sub SetFromGEOALL(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef sideframe2 As GraphSettings, ByRef Plus As Boolean)
            If Me.Geo Is Nothing Then Me.Geo = New GraphSeries("Moment")
            If Me.Geo.Geometry Is Nothing Then Me.Geo.Geometry = New PathShape(0, 0, 0, 0)

            ' The point count comes from Zdepth, so FdepthTEN and FdepthCOMP must be at least that
            ' long.
            Dim nLayers As Int32 = PileResult.MyRes.Zdepth.GetUpperBound(0)
            Dim GEOALL(nLayers) As Double
            Dim Z(nLayers) As Double
            If Plus Then

                For i = 0 To nLayers

                    GEOALL(i) = PileResult.MyRes.FdepthTEN(i)
                    ' Converts depth to elevation. With PileResult.Z = 10 and a depth of 2.5, the
                    ' point is drawn at 7.5.
                    Z(i) = PileResult.Z - PileResult.MyRes.Zdepth(i)

                Next
            Else
                For i = 0 To nLayers

                    GEOALL(i) = PileResult.MyRes.FdepthCOMP(i)
                    Z(i) = PileResult.Z - PileResult.MyRes.Zdepth(i)

                Next
            End If

            ' SetFromGraph places the values against the elevations using both graph frames: X and
            ' Y scales from sideframe, plus a second X scale from sideframe2.
            Me.Geo.SetFromGraph(GEOALL, BinaryResources.GetDouble(9), Z, marginwidth, marginheight, zhist, sideframe, sideframe2, sideframe.XScale, sideframe.YScale, sideframe2.XScale)

        End Sub

        ''' <summary>
        ''' Mirror of SetFromGEOALL for the FdepthTEN_ULT and FdepthCOMP_ULT arrays, drawn into
        ''' GeoUlt.
        ''' </summary>
        Public Sub SetFromGEOULT(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef sideframe2 As GraphSettings, ByRef Plus As Boolean)
            If Me.GeoUlt Is Nothing Then Me.Geo = New GraphSeries("Moment")
            If Me.GeoUlt.Geometry Is Nothing Then Me.GeoUlt.Geometry = New PathShape(0, 0, 0, 0)

            Dim nLayers As Int32 = PileResult.MyRes.Zdepth.GetUpperBound(0)
            Dim GEOULT(nLayers) As Double
            Dim Z(nLayers) As Double
            If Plus Then

                For i = 0 To nLayers

                    GEOULT(i) = PileResult.MyRes.FdepthTEN_ULT(i)
                    Z(i) = PileResult.Z - PileResult.MyRes.Zdepth(i)

                Next
            Else
                For i = 0 To nLayers

                    GEOULT(i) = PileResult.MyRes.FdepthCOMP_ULT(i)
                    Z(i) = PileResult.Z - PileResult.MyRes.Zdepth(i)

                Next
            End If

            Me.GeoUlt.SetFromGraph(GEOULT, BinaryResources.GetDouble(9), Z, marginwidth, marginheight, zhist, sideframe, sideframe2, sideframe.XScale, sideframe.YScale, sideframe2.XScale)

        End Sub

        ''' <summary>
        ''' Plots TtorqueCalc against elevation, with the count taken from Ztorque. Each elevation
        ''' is PileResult.Z minus the matching Ztorque value.
        ''' </summary>
        Public Sub SetFromTorque(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef sideframe2 As GraphSettings)
            If Me.Torque Is Nothing Then Me.Torque = New GraphSeries("Moment")
            If Me.Torque.Geometry Is Nothing Then Me.Torque.Geometry = New PathShape(0, 0, 0, 0)


            Dim nLayers As Int32 = PileResult.MyRes.Ztorque.GetUpperBound(0)

            Dim TorqueVals(nLayers), Z(nLayers) As Double
            For i = 0 To nLayers

                TorqueVals(i) = PileResult.MyRes.TtorqueCalc(i)
                Z(i) = PileResult.Z - PileResult.MyRes.Ztorque(i)


            Next

            Me.Torque.SetFromGraph(TorqueVals, BinaryResources.GetDouble(9), Z, marginwidth, marginheight, zhist, sideframe, sideframe2, sideframe.XScale, sideframe.YScale, sideframe2.XScale)

        End Sub


        ''' <summary>
        ''' Plots the stage's PYresponse P values against their negated y values in DeflectionY.
        ''' </summary>
        Public Sub SetFromDY(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef sideframe2 As GraphSettings)
            If DeflectionY Is Nothing Then Torque = New GraphSeries("Moment")
            If Me.DeflectionY.Geometry Is Nothing Then Me.DeflectionY.Geometry = New PathShape(0, 0, 0, 0)


            Dim nLayers As Int32 = PileResult.MyRes.PYresponse(stage_i).P.GetUpperBound(0)

            Dim P(nLayers), y(nLayers) As Double
            For i = 0 To nLayers

                P(i) = PileResult.MyRes.PYresponse(stage_i).P(i)
                ' y is sign-flipped for drawing, and DetectDrawValueTracker negates Positions
                ' again so the label shows the stored sign. For example, y = 0.02 is drawn at
                ' -0.02 and reported as 0.02.
                y(i) = -PileResult.MyRes.PYresponse(stage_i).y(i)


            Next

            Me.DeflectionY.SetFromGraph(P, BinaryResources.GetDouble(9), y, marginwidth, marginheight, zhist, sideframe, sideframe2, sideframe.XScale, sideframe.YScale, sideframe2.XScale)

        End Sub


        ''' <summary>
        ''' Builds the side-shear track from tf_shaft. The same values are passed as both the first
        ''' and second arrays, the slots the moment and shear tracks use for top and bottom values.
        ''' </summary>
        Public Sub SetFromSideShear(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)
            If Me.SideShear Is Nothing Then Me.SideShear = New GraphSeries("Side Shear")
            If Me.SideShear.Geometry Is Nothing Then Me.SideShear.Geometry = New PathShape(0, 0, 0, 0)

            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim Qs(nLayers), Qs2(nLayers) As Double
            For i = 0 To nLayers

                Qs(i) = PileResult.MyRes.StressPoints(stage_i).tf_shaft(i)
                Qs2(i) = PileResult.MyRes.StressPoints(stage_i).tf_shaft(i)

            Next


            Me.SideShear.SetFromRotatedGraph(Me.SideShear.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, Qs, Qs2)

        End Sub

        ''' <summary>
        ''' Writes each stress point's uWaveX into HorizontalShear, replacing any reaction curve
        ''' already there.
        ''' </summary>
        Public Sub SetFromUwave(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)
            If HorizontalShear Is Nothing Then HorizontalShear = New GraphSeries("Horizontal Reaction")
            If Me.HorizontalShear.Geometry Is Nothing Then Me.HorizontalShear.Geometry = New PathShape(0, 0, 0, 0)

            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim Uwave(nLayers) As Double
            For i = 0 To nLayers

                Uwave(i) = PileResult.MyRes.StressPoints(stage_i).uWaveX(i)

            Next


            HorizontalShear.SetFromRotatedGraph(HorizontalShear.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, Uwave)

        End Sub

        ''' <summary>
        ''' Same as SetFromUwave but with uFlowX, again drawn into HorizontalShear.
        ''' </summary>
        Public Sub SetFromUFlow(ByRef stage_i As Int32, ByRef PileResult As MOD_PileClass.Pile, ByRef sideframe As GraphSettings, ByRef zhist As Double, ByRef marginwidth As Int32, ByRef marginheight As Int32, ByRef VerticalExagScale As Double)
            If HorizontalShear Is Nothing Then HorizontalShear = New GraphSeries("Horizontal Reaction")
            If Me.HorizontalShear.Geometry Is Nothing Then Me.HorizontalShear.Geometry = New PathShape(0, 0, 0, 0)

            Dim nLayers As Int32 = PileResult.MyRes.StressPoints(stage_i).Z.GetUpperBound(0)

            Dim Uflow(nLayers) As Double
            For i = 0 To nLayers

                Uflow(i) = PileResult.MyRes.StressPoints(stage_i).uFlowX(i)

            Next


            HorizontalShear.SetFromRotatedGraph(HorizontalShear.Geometry.Path, PileResult.MyRes.StressPoints(stage_i).X, PileResult.MyRes.StressPoints(stage_i).Z, sideframe, zhist, marginwidth, marginheight, VerticalExagScale, 2, Uflow)


        End Sub


        ''' <summary>
        ''' For each enabled pane, redraws the series path in its highlight color when the pointer
        ''' lies on it. Pane 0 is the HorizontalShear pane; the other pane indexes come from
        ''' BinaryResources.
        ''' </summary>
        Public Sub DetectAndDrawPaths(ByRef g As Graphics, ByRef pane As Boolean(), ByRef mx As Int32, ByRef my As Int32, ByRef pile As SummaryTableBuilder.DesignSection)

            If pane(0) Then
                If HorizontalShear.Geometry.IsDetected(mx, my) Then HorizontalShear.Geometry.Draw(g, Color.LightYellow)
            End If


            If pane(BinaryResources.GetInt(263)) Then
                If uWave.Geometry.IsDetected(mx, my) Then uWave.Geometry.Draw(g, Color.LightBlue)

            End If


            If pane(BinaryResources.GetInt(19)) Then
                If Me.Moment.Geometry.IsDetected(mx, my) Then Moment.Geometry.Draw(g, Color.LightGreen)
            End If

            If pane(BinaryResources.GetInt(20)) Then
                If Me.Shear.Geometry.IsDetected(mx, my) Then Me.Shear.Geometry.Draw(g, Color.LightSeaGreen)
            End If

            If pane(BinaryResources.GetInt(21)) Then
                If Me.DeflectionX.Geometry.IsDetected(mx, my) Then Me.DeflectionX.Geometry.Draw(g, Color.LightGray)
            End If

            If pane(BinaryResources.GetInt(70)) Then
                If Me.DeflectionY.Geometry.IsDetected(mx, my) Then Me.DeflectionY.Geometry.Draw(g, Color.Orange)
            End If


            If pane(BinaryResources.GetInt(74)) Then
                If Me.Geo.Geometry.IsDetected(mx, my) Then Me.Geo.Geometry.Draw(g, Color.LightCyan)
                ' GeoUlt is considered only when the Geo pane is on and its own pane flag is also
                ' set. It shares Geo's LightCyan.
                If pane(BinaryResources.GetInt(39)) Then If Me.GeoUlt.Geometry.IsDetected(mx, my) Then Me.GeoUlt.Geometry.Draw(g, Color.LightCyan)

            End If

            If pane(BinaryResources.GetInt(257)) Then
                ' Torque is highlighted only when the first anchor is helical, even if its pane is
                ' on.
                If pile.Anchors3(0).IsHelical Then
                    If Me.Torque.Geometry.IsDetected(mx, my) Then Me.Torque.Geometry.Draw(g, Color.LightCyan)
                End If
            End If


            If pane(BinaryResources.GetInt(259)) Then
                If Me.SideShear.Geometry.IsDetected(mx, my) Then Me.SideShear.Geometry.Draw(g, Color.Red)
            End If

        End Sub

        ''' <summary>
        ''' For each enabled pane the pointer is over, draws a cross mark and a value label at the
        ''' nearest plotted point. MeasureSize sets both the mark size and the label offset for
        ''' every series.
        ''' </summary>
        Public Sub DetectDrawValueTracker(ByRef g As Graphics, ByRef pane As Boolean(), ByRef mx As Int32, ByRef my As Int32, ByRef pile As SummaryTableBuilder.DesignSection)

            Dim indexer As Int32, MeasureSize As Int32 = BinaryResources.GetInt(21)

            If pane(0) Then
                If HorizontalShear.Geometry.IsDetected(mx, my) Then
                    ' A negative index means no plotted point matched the pointer, so nothing is
                    ' drawn for this series.
                    indexer = HorizontalShear.Return_IndexAtPixelXY(mx, my, 2)

                    If indexer >= 0 Then
                        DrawCrossHair(g, HorizontalShear.PixelX(indexer), HorizontalShear.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)

                        ' The label is the value rounded to the project's digit setting plus a
                        ' unit suffix from GeneralInfo. The raw value decides which side of the
                        ' mark the text goes.
                        DrawAllignedVal(g, HorizontalShear.PixelX(indexer), HorizontalShear.PixelY(indexer), MeasureSize, Math.Round(HorizontalShear.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Pigment, HorizontalShear.Values(indexer), UnitConversions.TitleFont)
                    End If

                End If
            End If

            If pane(BinaryResources.GetInt(263)) Then
                If uWave.Geometry.IsDetected(mx, my) Then
                    indexer = uWave.Return_IndexAtPixelXY(mx, my, 2)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.uWave.PixelX(indexer), Me.uWave.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        DrawAllignedVal(g, uWave.PixelX(indexer), uWave.PixelY(indexer), MeasureSize, Math.Round(uWave.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().ForceUnit, uWave.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If

            End If


            If pane(BinaryResources.GetInt(19)) Then
                If Me.Moment.Geometry.IsDetected(mx, my) Then
                    indexer = Moment.Return_IndexAtPixelXY(mx, my, 2)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Moment.PixelX(indexer), Moment.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        ' Moments round with MomentDigits and deflections with DisplacementDigits;
                        ' the other series use RoundingDigits.
                        DrawAllignedVal(g, Moment.PixelX(indexer), Moment.PixelY(indexer), MeasureSize, Math.Round(Moment.Values(indexer), CountryLookup.Project3D.GeneralInfo.MomentDigits) & CountryLookup.GeneralInfo().Material, Moment.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
            End If

            If pane(BinaryResources.GetInt(20)) Then
                If Me.Shear.Geometry.IsDetected(mx, my) Then
                    indexer = Me.Shear.Return_IndexAtPixelXY(mx, my, 2)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.Shear.PixelX(indexer), Me.Shear.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        DrawAllignedVal(g, Me.Shear.PixelX(indexer), Me.Shear.PixelY(indexer), MeasureSize, Math.Round(Me.Shear.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().ForceUnit, Me.Shear.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
            End If


            If pane(BinaryResources.GetInt(21)) Then
                If Me.DeflectionX.Geometry.IsDetected(mx, my) Then
                    indexer = Me.DeflectionX.Return_IndexAtPixelXY(mx, my, 2)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.DeflectionX.PixelX(indexer), Me.DeflectionX.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        DrawAllignedVal(g, Me.DeflectionX.PixelX(indexer), Me.DeflectionX.PixelY(indexer), MeasureSize, Math.Round(Me.DeflectionX.Values(indexer), CountryLookup.Project3D.GeneralInfo.DisplacementDigits) & CountryLookup.GeneralInfo().Finish, Me.DeflectionX.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
            End If

            If pane(BinaryResources.GetInt(70)) Then
                If Me.DeflectionY.Geometry.IsDetected(mx, my) Then
                    indexer = Me.DeflectionY.Return_IndexAtPixelXY(mx, my, 2)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.DeflectionY.PixelX(indexer), Me.DeflectionY.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        ' Shows two readings: the P value with the force unit and, after a gap,
                        ' the displacement with its sign restored by negating the plotted
                        ' position.
                        DrawAllignedVal(g, Me.DeflectionY.PixelX(indexer), Me.DeflectionY.PixelY(indexer), MeasureSize, Math.Round(Me.DeflectionY.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().ForceUnit & "    " & Math.Round(-Me.DeflectionY.Positions(indexer), CountryLookup.Project3D.GeneralInfo.DisplacementDigits) & CountryLookup.GeneralInfo().Finish, Me.DeflectionY.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
            End If


            If pane(BinaryResources.GetInt(74)) Then
                If Me.Geo.Geometry.IsDetected(mx, my) Then
                    ' The depth tracks pick their point from the pointer's Y alone, while the
                    ' rotated tracks above search by both X and Y.
                    indexer = Me.Geo.Return_IndexAtPixelY(my)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.Geo.PixelX(indexer), Me.Geo.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        DrawAllignedVal(g, Me.Geo.PixelX(indexer), Me.Geo.PixelY(indexer), MeasureSize, Math.Round(Me.Geo.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().ForceUnit, Me.Geo.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
                If pane(BinaryResources.GetInt(39)) Then
                    If Me.GeoUlt.Geometry.IsDetected(mx, my) Then
                        indexer = Me.GeoUlt.Return_IndexAtPixelY(my)
                        If indexer >= 0 Then
                            DrawCrossHair(g, Me.GeoUlt.PixelX(indexer), Me.GeoUlt.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                            DrawAllignedVal(g, Me.GeoUlt.PixelX(indexer), Me.GeoUlt.PixelY(indexer), MeasureSize, Math.Round(Me.GeoUlt.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().ForceUnit, Me.GeoUlt.Values(indexer), UnitConversions.TitleFont)
                        End If
                    End If
                End If

            End If


            If pane(BinaryResources.GetInt(257)) Then

                If Me.Torque.Geometry.IsDetected(mx, my) Then
                    indexer = Me.Torque.Return_IndexAtPixelY(my)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.Torque.PixelX(indexer), Me.Torque.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        DrawAllignedVal(g, Me.Torque.PixelX(indexer), Me.Torque.PixelY(indexer), MeasureSize, Math.Round(Me.Torque.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material, Me.Torque.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
            End If


            If pane(BinaryResources.GetInt(259)) Then
                If Me.SideShear.Geometry.IsDetected(mx, my) Then
                    indexer = Me.SideShear.Return_IndexAtPixelY(my)
                    If indexer >= 0 Then
                        DrawCrossHair(g, Me.SideShear.PixelX(indexer), Me.SideShear.PixelY(indexer), MeasureSize, System.Drawing.Pens.Black)
                        ' Side shear is rounded to two more digits than the other force values.
                        DrawAllignedVal(g, Me.SideShear.PixelX(indexer), Me.SideShear.PixelY(indexer), MeasureSize, Math.Round(Me.SideShear.Values(indexer), CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2) & CountryLookup.GeneralInfo().Pigment, Me.SideShear.Values(indexer), UnitConversions.TitleFont)
                    End If
                End If
            End If


        End Sub

        ''' <summary>
        ''' Marks the first pointed-at series as enabled and hidden, then returns True. If no series
        ''' is hit, the function ends without a Return and yields False, VB's default for Boolean.
        ''' </summary>
        Public Function IsDetected(ByRef pane As Boolean(), ByRef mx As Int32, ByRef my As Int32, ByRef pile As SummaryTableBuilder.DesignSection) As Boolean
            ' When pane 0 is on, only HorizontalShear is tested and every other pane is skipped.
            If pane(0) Then
                If Me.HorizontalShear.Geometry.IsDetected(mx, my) Then
                    Me.HorizontalShear.Geometry.IsEnabled = True
                    Me.HorizontalShear.IsVisible = False
                    Return True
                End If
            Else

                ' Moment is disabled before any test, so only a Moment hit in a later call turns
                ' it on again.
                Moment.Geometry.IsEnabled = False

                ' The ElseIf chain tests only the first enabled pane, in this order: moment,
                ' shear, X deflection, Y deflection, geo, torque, side shear. A miss on that pane
                ' does not fall through to the next one.
                If pane(BinaryResources.GetInt(19)) Then
                    If Me.Moment.Geometry.IsDetected(mx, my) Then
                        ' Setting IsEnabled to True while IsVisible becomes False creates the
                        ' mismatch that ChangeIsDetected looks for.
                        Me.Moment.Geometry.IsEnabled = True
                        Me.Moment.IsVisible = False
                        Return True

                    End If


                ElseIf pane(BinaryResources.GetInt(20)) Then


                    If Me.Shear.Geometry.IsDetected(mx, my) Then
                        Me.Shear.Geometry.IsEnabled = True
                        Me.Shear.IsVisible = False
                        Return True
                    End If

                ElseIf pane(BinaryResources.GetInt(21)) Then


                    If Me.DeflectionX.Geometry.IsDetected(mx, my) Then
                        Me.DeflectionX.Geometry.IsEnabled = True
                        Me.DeflectionX.IsVisible = False
                        Return True
                    End If

                ElseIf pane(BinaryResources.GetInt(70)) Then


                    If Me.DeflectionY.Geometry.IsDetected(mx, my) Then
                        Me.DeflectionY.Geometry.IsEnabled = True
                        Me.DeflectionY.IsVisible = False
                        Return True
                    End If


                ElseIf pane(BinaryResources.GetInt(74)) Then

                    If Me.Geo.Geometry.IsDetected(mx, my) Then

                        Me.Geo.Geometry.IsEnabled = True
                        Me.Geo.IsVisible = False
                        Return True

                    End If


                ElseIf pane(BinaryResources.GetInt(257)) Then


                    If pile.Anchors3(0).IsHelical Then
                        If Me.Torque.Geometry.IsDetected(mx, my) Then
                            Me.Torque.Geometry.IsEnabled = True
                            Me.Torque.IsVisible = False
                            Return True

                        End If
                    End If

                ElseIf pane(BinaryResources.GetInt(259)) Then


                    If Me.SideShear.Geometry.IsDetected(mx, my) Then
                        Me.SideShear.Geometry.IsEnabled = True
                        Me.SideShear.IsVisible = False
                        Return True
                    End If


                End If
            End If


        End Function

        ''' <summary>
        ''' Returns True as soon as any listed series has IsEnabled different from IsVisible, which
        ''' is the state IsDetected leaves after a hit. It decides from those flags alone.
        ''' </summary>
        Public Function ChangeIsDetected(ByRef pane As Boolean(), ByRef mx As Int32, ByRef my As Int32) As Boolean


            If Moment.Geometry.IsEnabled <> Moment.IsVisible Then
                Return True
            ElseIf DeflectionX.Geometry.IsEnabled <> DeflectionX.IsVisible Then
                Return True
            ElseIf DeflectionY.Geometry.IsEnabled <> DeflectionY.IsVisible Then
                Return True
            ElseIf Me.Shear.Geometry.IsEnabled <> Me.Shear.IsVisible Then
                Return True
            ElseIf Pile.Geometry.IsEnabled <> Pile.IsVisible Then
                Return True
            ElseIf Me.Geo.Geometry.IsEnabled <> Me.Geo.IsVisible Then
                Return True
            ElseIf Me.Torque.Geometry.IsEnabled <> Me.Torque.IsVisible Then
                Return True
            ElseIf Me.SideShear.Geometry.IsEnabled <> Me.SideShear.IsVisible Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Draws an X-shaped mark from two diagonals through the point. Each diagonal reaches
        ''' MeasureSize divided by a resource constant in every direction. The Double results are
        ''' converted to Int32 on assignment, so VB rounds them to whole pixels.
        ''' </summary>
        Private Sub DrawCrossHair(ByRef g As Graphics, ByRef xpath As Int32, ByRef ypath As Int32, ByRef MeasureSize As Int32, ByRef pen As System.Drawing.Pen)

            Dim X1, Y1, X2, Y2 As Int32
            X1 = xpath - (MeasureSize / BinaryResources.GetDouble(11))
            Y1 = ypath - (MeasureSize / BinaryResources.GetDouble(11))
            X2 = xpath + (MeasureSize / BinaryResources.GetDouble(11))
            Y2 = ypath + (MeasureSize / BinaryResources.GetDouble(11))
            g.DrawLine(pen, X1, Y1, X2, Y2)
            g.DrawLine(pen, X1, Y2, X2, Y1)

        End Sub
        ''' <summary>
        ''' Places the label beside the mark's bounding box: to the right when the value is above a
        ''' resource threshold, to the left when below. A value exactly at the threshold gets no
        ''' label.
        ''' </summary>
        Private Sub DrawAllignedVal(ByRef g As Graphics, ByRef xpath As Int32, ByRef ypath As Int32,
                        ByRef MeasureSize As Int32, ByRef str As String, ByRef value As Double, ByRef font As Font)

            Dim xpath1 As Int32 = xpath - (MeasureSize / BinaryResources.GetDouble(11))
            Dim Ypath1 As Int32 = ypath - (MeasureSize / BinaryResources.GetDouble(11))
            Dim Xpath2 As Int32 = xpath + (MeasureSize / BinaryResources.GetDouble(11))
            Dim Ypath2 As Int32 = ypath + (MeasureSize / BinaryResources.GetDouble(11))

            If value > BinaryResources.GetDouble(8) Then
                ' Three pixels of gap keep the text clear of the mark's right edge.
                Xpath2 += 3
                g.DrawString(str, font, Brushes.Black, Xpath2, Ypath1)

            End If
            If value < BinaryResources.GetDouble(8) Then
                ' Measuring the string lets the text end five pixels left of the mark. With xpath1
                ' = 100 and a width of 40, the text starts at 55.
                Dim w As Int32 = g.MeasureString(str, font).Width
                xpath1 = xpath1 - w - 5
                g.DrawString(str, font, Brushes.Black, xpath1, Ypath1)

            End If


        End Sub

    End Class

End Module
