' Builds the plotted result curves of one pile so they can be picked with the mouse, then
' highlights and labels the curve under the cursor. The SetFrom methods copy one stage's pile
' results into temporary arrays and hand them to a GraphSeries, which keeps pixel positions,
' values and a detection path. At a cursor position MyX, MyY, PileResultTracks_DetectDraw first
' highlights every switched-on curve that is hit and then marks its nearest point with a cross and
' a rounded value. All state sits in the single module-level PileResultsTracking instance. The
' detection methods reach MyDetect without a null check, so a series' detector has to exist (the
' SetFrom methods make sure of that) before its switch is turned on.
Imports HelixPile.MOD_NewDrawingFunctions

Module MOD_PileResultsTracker
    ''' <summary>
    ''' Shared tracker that PileResultTracks_DetectDraw works on, so the SetFrom methods and the
    ''' detection calls must target this same instance for the paths to line up.
    ''' </summary>
    Public PileResultsTracking As New PileResultsTracker
    ''' <summary>
    ''' Places of the result curves in the DrawMyResults switches, as the drawing code reads them.
    ''' </summary>
    Public Enum PileRes
        ''' <summary>
        ''' Each value is used as an index into the Boolean switch array, so that array must be long
        ''' enough to hold the largest one, PileWave at 51.
        ''' </summary>
        PileLateralSoilReaction = 0
        PileM = 8
        PileV = 9
        PileDX = 10
        PiletSettle = 24
        PileTension = 28
        PileSerewTorque = 39
        PileTensionULT = 41
        PilesidefrictionF = 44
        PileWave = 51
    End Enum
    ''' <summary>
    ''' Does nothing unless the section and stage MyN are calculated and the first anchor is active
    ''' in that stage, so it never reads results of a stage that has no curves.
    ''' </summary>
    Public Sub PileResultTracks_DetectDraw(ByRef g As Graphics, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef MyX As Integer, ByRef MyY As Integer)
        ' AndAlso short-circuits, so Stages(MyN) is read only once the section itself is
        ' calculated.
        If DS.IsCalculated AndAlso DS.Stages(MyN).IsCalculated Then
            If DS.Anchors3(0).IsActive(MyN) Then
                ' The highlight is drawn before the value tracker, so the crosshair and label are
                ' painted over the highlighted curve rather than hidden beneath it.
                PileResultsTracking.DetectAndDrawPaths(g, DrawMyResults, MyX, MyY, DS)
                PileResultsTracking.DetectDrawValueTracker(g, DrawMyResults, MyX, MyY, DS)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds one GraphSeries per result curve; each series carries its detect shape, pixel
    ''' coordinates, values and positions, which the SetFrom methods fill and the detection methods
    ''' read.
    ''' </summary>
    Public Class PileResultsTracker
        Public Torque As New GraphRenderers.GraphSeries("Installation Torque")
        Public M As New GraphRenderers.GraphSeries("Moment")
        Public V As New GraphRenderers.GraphSeries("Shear")
        Public P As New GraphRenderers.GraphSeries("Axial load")
        Public DX As New GraphRenderers.GraphSeries("Lateral displacement")
        Public SH As New GraphRenderers.GraphSeries("Lateral soil reaction")
        Public u As New GraphRenderers.GraphSeries("Water pressure")
        Public tF As New GraphRenderers.GraphSeries("Shear resistance")
        Public DY As New GraphRenderers.GraphSeries("Settlement")

        ''' <summary>
        ''' Depth curves of geotechnical capacity; these are built with SetFromGraph against depth
        ''' rather than along the rotated pile axis.
        ''' </summary>
        Public GEOALL As New GraphRenderers.GraphSeries("Allowable geotechnical capacity")
        Public GEOULT As New GraphRenderers.GraphSeries("Ultimate geotechnical capacity")
        Public tF_shaft As New GraphRenderers.GraphSeries("Shaft side shear")

        Public uWave As New GraphRenderers.GraphSeries("Wave load")

        ''' <summary>
        ''' Replaces several series that the field initializers already created, so after
        ''' construction tF_shaft carries the label "Side shear" instead of the initializer's label.
        ''' </summary>
        Public Sub New()
            M = New GraphRenderers.GraphSeries("Moment")
            V = New GraphRenderers.GraphSeries("Shear")
            P = New GraphRenderers.GraphSeries("Axial load")
            DX = New GraphRenderers.GraphSeries("Lateral displacement")
            SH = New GraphRenderers.GraphSeries("Lateral soil reaction")
            u = New GraphRenderers.GraphSeries("Water pressure")
            tF = New GraphRenderers.GraphSeries("Shear resistance")
            DY = New GraphRenderers.GraphSeries("Settlement")
            tF_shaft = New GraphRenderers.GraphSeries("Side shear")
        End Sub

        ''' <summary>
        ''' Sizes the value array by the upper bound of stage MyN's Z array and reads PYpileRES at
        ''' each index, so PYpileRES must have at least as many entries as Z. The values are then
        ''' laid along the pile's X and Z points, scaled by SCLRESULT and shifted by Xo, Yo and
        ''' Offset.
        ''' </summary>
        Public Sub SetFromHreaction(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If SH Is Nothing Then SH = New GraphRenderers.GraphSeries("Lateral soil reaction")
            ' A zero-sized PathShape is created when none exists, so there is always a Path to
            ' hand to SetFromRotatedGraph.
            If SH.MyDetect Is Nothing Then SH.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV(UB) As Double
            For I As Integer = 0 To UB
                tempV(I) = MyP.MyRes.StressPoints(MyN).PYpileRES(I).HReaction_XX
            Next
            SH.SetFromRotatedGraph(SH.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV)
        End Sub

        ''' <summary>
        ''' Passes two value arrays, the moment at the top and at the bottom of each point, so the
        ''' graph can show both ends where they differ.
        ''' </summary>
        Public Sub SetFromMoment(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If M Is Nothing Then M = New GraphRenderers.GraphSeries("Moment")
            If M.MyDetect Is Nothing Then M.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV1(UB) As Double
            Dim tempV2(UB) As Double
            For I As Integer = 0 To UB
                tempV1(I) = MyP.MyRes.StressPoints(MyN).PYpileRES(I).MTOP_XX
                tempV2(I) = MyP.MyRes.StressPoints(MyN).PYpileRES(I).MBOT_XX
            Next
            M.SetFromRotatedGraph(M.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV1, tempV2)
        End Sub

        ''' <summary>
        ''' Same pattern as the moment curve, but uses the shear at the top and bottom of each
        ''' point.
        ''' </summary>
        Public Sub SetFromShear(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If V Is Nothing Then V = New GraphRenderers.GraphSeries("Shear")
            If V.MyDetect Is Nothing Then V.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV1(UB) As Double
            Dim tempV2(UB) As Double
            For I As Integer = 0 To UB
                tempV1(I) = MyP.MyRes.StressPoints(MyN).PYpileRES(I).VTOP_XX
                tempV2(I) = MyP.MyRes.StressPoints(MyN).PYpileRES(I).VBOT_XX
            Next
            V.SetFromRotatedGraph(V.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV1, tempV2)
        End Sub

        ''' <summary>
        ''' One value per stress point, the lateral displacement, drawn along the pile like the soil
        ''' reaction.
        ''' </summary>
        Public Sub SetFromDX(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If DX Is Nothing Then DX = New GraphRenderers.GraphSeries("Shear")
            If DX.MyDetect Is Nothing Then DX.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV(UB) As Double
            For I As Integer = 0 To UB
                tempV(I) = MyP.MyRes.StressPoints(MyN).PYpileRES(I).DX
            Next
            DX.SetFromRotatedGraph(DX.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV)
        End Sub

        ''' <summary>
        ''' Builds the allowable capacity curve against elevation. IsTension picks the tension or
        ''' compression array, and both arrays are read up to the upper bound of Zdepth.
        ''' </summary>
        Public Sub SetFromGEOALL(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef IsTension As Boolean)
            If GEOALL Is Nothing Then GEOALL = New GraphRenderers.GraphSeries("Allowable geotechnical capacity")
            If GEOALL.MyDetect Is Nothing Then GEOALL.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim N As Integer = MyP.MyRes.Zdepth.GetUpperBound(0)
            Dim tempPOINT(N), tempDepth(N) As Double
            If IsTension Then
                For I As Integer = 0 To N
                    tempPOINT(I) = MyP.MyRes.FdepthTEN(I)
                    ' Turns depth into elevation from the pile's Z. For example, with Z = 10 and
                    ' Zdepth = 3 this gives 7, so deeper points plot lower.
                    tempDepth(I) = MyP.Z - MyP.MyRes.Zdepth(I)
                Next
            Else
                For I As Integer = 0 To N
                    tempPOINT(I) = MyP.MyRes.FdepthCOMP(I)
                    tempDepth(I) = MyP.Z - MyP.MyRes.Zdepth(I)
                Next
            End If
            ' The value array is plotted with MyG's scales and MyGS.XScale at horizontal position
            ' MyXplot, with the elevations as positions; the tracker later looks these points up
            ' by pixel Y.
            GEOALL.SetFromGraph(tempPOINT, 1, tempDepth, Xo, Yo, MyXplot, MyG, MyGS, MyG.XScale, MyG.YScale, MyGS.XScale)
        End Sub

        ''' <summary>
        ''' Mirrors the allowable curve, but reads the ultimate capacity arrays for tension or
        ''' compression.
        ''' </summary>
        Public Sub SetFromGEOULT(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef IsTension As Boolean)
            If GEOULT Is Nothing Then GEOALL = New GraphRenderers.GraphSeries("Ultimate geotechnical capacity")
            If GEOULT.MyDetect Is Nothing Then GEOALL.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim N As Integer = MyP.MyRes.Zdepth.GetUpperBound(0)
            Dim tempPOINT(N), tempDepth(N) As Double
            If IsTension Then
                For I As Integer = 0 To N
                    tempPOINT(I) = MyP.MyRes.FdepthTEN_ULT(I)
                    tempDepth(I) = MyP.Z - MyP.MyRes.Zdepth(I)
                Next
            Else
                For I As Integer = 0 To N
                    tempPOINT(I) = MyP.MyRes.FdepthCOMP_ULT(I)
                    tempDepth(I) = MyP.Z - MyP.MyRes.Zdepth(I)
                Next
            End If
            GEOULT.SetFromGraph(tempPOINT, 1, tempDepth, Xo, Yo, MyXplot, MyG, MyGS, MyG.XScale, MyG.YScale, MyGS.XScale)
        End Sub

        ''' <summary>
        ''' The torque curve is sized by Ztorque and also reads TtorqueCalc up to that bound, with
        ''' each depth turned into elevation from the pile's Z.
        ''' </summary>
        Public Sub SetFromTorque(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyGS As GraphDrawing2.GraphSettings)
            If Torque Is Nothing Then Torque = New GraphRenderers.GraphSeries("Installation torque")
            If Torque.MyDetect Is Nothing Then Torque.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim N As Integer = MyP.MyRes.Ztorque.GetUpperBound(0)
            Dim tempP(N), tempZ(N) As Double
            For I As Integer = 0 To N
                tempP(I) = MyP.MyRes.TtorqueCalc(I)
                tempZ(I) = MyP.Z - MyP.MyRes.Ztorque(I)
            Next
            Torque.SetFromGraph(tempP, 1, tempZ, Xo, Yo, MyXplot, MyG, MyGS, MyG.XScale, MyG.YScale, MyGS.XScale)
        End Sub

        ''' <summary>
        ''' Plots stage MyN's load–settlement response. N comes from the P array, so y must have at
        ''' least as many entries.
        ''' </summary>
        Public Sub SetFromDY(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyGS As GraphDrawing2.GraphSettings)
            If DY Is Nothing Then Torque = New GraphRenderers.GraphSeries("Settlement")
            If DY.MyDetect Is Nothing Then DY.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim N As Integer = MyP.MyRes.PYresponse(MyN).P.GetUpperBound(0)
            Dim tempP(N), tempZ(N) As Double
            For I As Integer = 0 To N
                tempP(I) = MyP.MyRes.PYresponse(MyN).P(I)
                ' Settlement is negated so it grows downwards. For example, y = 0.02 is stored as
                ' -0.02, and the value tracker negates it back to 0.02 for its label.
                tempZ(I) = -MyP.MyRes.PYresponse(MyN).y(I)
            Next
            DY.SetFromGraph(tempP, 1, tempZ, Xo, Yo, MyXplot, MyG, MyGS, MyG.XScale, MyG.YScale, MyGS.XScale)
        End Sub

        ''' <summary>
        ''' Both arrays receive the same tf_shaft value, so the top and bottom of each point
        ''' coincide and the curve runs through single values.
        ''' </summary>
        Public Sub SetFromSideShear(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If tF_shaft Is Nothing Then tF_shaft = New GraphRenderers.GraphSeries("Side shear")
            If tF_shaft.MyDetect Is Nothing Then tF_shaft.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV1(UB) As Double
            Dim tempV2(UB) As Double
            For I As Integer = 0 To UB
                tempV1(I) = MyP.MyRes.StressPoints(MyN).tf_shaft(I)
                tempV2(I) = MyP.MyRes.StressPoints(MyN).tf_shaft(I)
            Next
            tF_shaft.SetFromRotatedGraph(tF_shaft.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV1, tempV2)
        End Sub

        ''' <summary>
        ''' Reads the wave load at each stress point and builds the rotated curve into the SH
        ''' series.
        ''' </summary>
        Public Sub SetFromUwave(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If SH Is Nothing Then SH = New GraphRenderers.GraphSeries("Wave load")
            If SH.MyDetect Is Nothing Then SH.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV1(UB) As Double
            For I As Integer = 0 To UB
                tempV1(I) = MyP.MyRes.StressPoints(MyN).uWaveX(I)
            Next
            SH.SetFromRotatedGraph(SH.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV1)
        End Sub

        ''' <summary>
        ''' Same as the wave load, but reads the flow load at each stress point.
        ''' </summary>
        Public Sub SetFromUFlow(ByRef MyN As Integer, ByRef MyP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLRESULT As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Offset As Double)
            If SH Is Nothing Then SH = New GraphRenderers.GraphSeries("Flow load")
            If SH.MyDetect Is Nothing Then SH.MyDetect = New PathDetection.PathShape(0, 0, 0, 0)
            Dim UB As Integer = MyP.MyRes.StressPoints(MyN).Z.GetUpperBound(0)
            Dim tempV1(UB) As Double
            For I As Integer = 0 To UB
                tempV1(I) = MyP.MyRes.StressPoints(MyN).uFlowX(I)
            Next
            SH.SetFromRotatedGraph(SH.MyDetect.Path, MyP.MyRes.StressPoints(MyN).X, MyP.MyRes.StressPoints(MyN).Z, MyG, SCLRESULT, Xo, Yo, Offset, 2, tempV1)
        End Sub

        ''' <summary>
        ''' Highlights each curve whose switch is on and whose detect path contains the cursor;
        ''' several can be highlighted at once because the checks are independent Ifs.
        ''' </summary>
        Public Sub DetectAndDrawPaths(ByRef g As Graphics, ByRef MyDrawResults() As Boolean, ByRef MyX As Integer, ByRef MyY As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
            ' the lateral soil reaction for the current pile
            If MyDrawResults(PileRes.PileLateralSoilReaction) Then
                If SH.MyDetect.IsDetected(MyX, MyY) Then SH.MyDetect.Draw(g, Color.LightYellow)
            End If
            If MyDrawResults(PileRes.PileWave) Then
                If uWave.MyDetect.IsDetected(MyX, MyY) Then uWave.MyDetect.Draw(g, Color.LightBlue)
            End If
            ' and the current bending moment graph
            If MyDrawResults(PileRes.PileM) Then
                If M.MyDetect.IsDetected(MyX, MyY) Then M.MyDetect.Draw(g, Color.LightGreen)
            End If
            ' the current shear graph
            If MyDrawResults(PileRes.PileV) Then
                If V.MyDetect.IsDetected(MyX, MyY) Then V.MyDetect.Draw(g, Color.LightSeaGreen)
            End If
            ' the current pile displacement resulting from bending moment, shear and pile settlement
            If MyDrawResults(PileRes.PileDX) Then
                If DX.MyDetect.IsDetected(MyX, MyY) Then DX.MyDetect.Draw(g, Color.LightGray)
            End If
            ' the pile settlement
            If MyDrawResults(PileRes.PiletSettle) Then
                If DY.MyDetect.IsDetected(MyX, MyY) Then DY.MyDetect.Draw(g, Color.Orange)
            End If
            ' The ultimate capacity is tested only inside the tension branch, so it is highlighted
            ' only when both the PileTension and PileTensionULT switches are on.
            If MyDrawResults(PileRes.PileTension) Then
                ' the pile tensile capacity
                If GEOALL.MyDetect.IsDetected(MyX, MyY) Then GEOALL.MyDetect.Draw(g, Color.LightCyan)
                ' the pile ultimate tensile capacity
                If MyDrawResults(PileRes.PileTensionULT) Then
                    If GEOULT.MyDetect.IsDetected(MyX, MyY) Then GEOULT.MyDetect.Draw(g, Color.LightCyan)
                End If
            End If
            ' the pile installation torque
            If MyDrawResults(PileRes.PileSerewTorque) Then
                ' Torque is highlighted only for a helical first anchor, even when its switch is
                ' on.
                If DS.Anchors3(0).IsHelical Then
                    If Torque.MyDetect.IsDetected(MyX, MyY) Then Torque.MyDetect.Draw(g, Color.LightCyan)
                End If
            End If
            If MyDrawResults(PileRes.PilesidefrictionF) Then
                If tF_shaft.MyDetect.IsDetected(MyX, MyY) Then tF_shaft.MyDetect.Draw(g, Color.Red)
            End If
        End Sub

        ''' <summary>
        ''' For each switched-on curve under the cursor, finds the nearest point index and draws a
        ''' cross there with the rounded value beside it; a negative index means no point was found,
        ''' and nothing is drawn.
        ''' </summary>
        Public Sub DetectDrawValueTracker(ByRef g As Graphics, ByRef MyDrawResults() As Boolean, ByRef MyX As Integer, ByRef MyY As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim I As Integer
            ' Crosshair size in pixels; DrawAllignedVal also uses it to keep the text clear of the
            ' cross.
            Dim MyS As Integer = 10
            Dim MyPEN As Pen
            Dim MyText As String
            If MyDrawResults(PileRes.PileLateralSoilReaction) Then
                If SH.MyDetect.IsDetected(MyX, MyY) Then
                    ' Curves laid along the rotated pile are searched with both cursor
                    ' coordinates, while the depth-plotted curves further down are searched by
                    ' pixel Y only.
                    I = SH.Return_IndexAtPixelXY(MyX, MyY, 2)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, SH.PixelX(I), SH.PixelY(I), MyS, MyPEN)
                        ' The value is rounded to the project's digit count and joined to its unit
                        ' string. For example, 12.3456 with RoundF = 2 gives "12.35" followed by
                        ' the unit.
                        MyText = Math.Round(SH.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitS
                        DrawAllignedVal(g, SH.PixelX(I), SH.PixelY(I), MyS, MyText, SH.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PileWave) Then
                If uWave.MyDetect.IsDetected(MyX, MyY) Then
                    I = uWave.Return_IndexAtPixelXY(MyX, MyY, 2)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, uWave.PixelX(I), uWave.PixelY(I), MyS, MyPEN)
                        MyText = Math.Round(uWave.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
                        DrawAllignedVal(g, uWave.PixelX(I), uWave.PixelY(I), MyS, MyText, uWave.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PileM) Then
                If M.MyDetect.IsDetected(MyX, MyY) Then
                    I = M.Return_IndexAtPixelXY(MyX, MyY, 2)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, M.PixelX(I), M.PixelY(I), MyS, MyPEN)
                        MyText = Math.Round(M.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundM) & MOD_3D_Project.GeneralInfo.UnitM
                        DrawAllignedVal(g, M.PixelX(I), M.PixelY(I), MyS, MyText, M.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PileV) Then
                If V.MyDetect.IsDetected(MyX, MyY) Then
                    I = V.Return_IndexAtPixelXY(MyX, MyY, 2)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, V.PixelX(I), V.PixelY(I), MyS, MyPEN)
                        MyText = Math.Round(V.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
                        DrawAllignedVal(g, V.PixelX(I), V.PixelY(I), MyS, MyText, V.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PileDX) Then
                If DX.MyDetect.IsDetected(MyX, MyY) Then
                    I = DX.Return_IndexAtPixelXY(MyX, MyY, 2)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, DX.PixelX(I), DX.PixelY(I), MyS, MyPEN)
                        MyText = Math.Round(DX.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & MOD_3D_Project.GeneralInfo.UnitD
                        DrawAllignedVal(g, DX.PixelX(I), DX.PixelY(I), MyS, MyText, DX.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PiletSettle) Then
                If DY.MyDetect.IsDetected(MyX, MyY) Then
                    I = DY.Return_IndexAtPixelXY(MyX, MyY, 2)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, DY.PixelX(I), DY.PixelY(I), MyS, MyPEN)
                        ' The label also gives the position after an "@", negated back to a
                        ' positive settlement and rounded with the displacement digits and unit.
                        MyText = Math.Round(DY.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF & "@" & Math.Round(-DY.Positions(I), MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & MOD_3D_Project.GeneralInfo.UnitD
                        DrawAllignedVal(g, DY.PixelX(I), DY.PixelY(I), MyS, MyText, DY.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PileTension) Then
                If GEOALL.MyDetect.IsDetected(MyX, MyY) Then
                    ' Capacity curves are plotted against elevation, so only the cursor's pixel Y
                    ' picks the point.
                    I = GEOALL.Return_IndexAtPixelY(MyY)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, GEOALL.PixelX(I), GEOALL.PixelY(I), MyS, MyPEN)
                        MyText = Math.Round(GEOALL.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
                        DrawAllignedVal(g, GEOALL.PixelX(I), GEOALL.PixelY(I), MyS, MyText, GEOALL.Values(I), MyFontSmall)
                    End If
                End If
                ' As with the highlight, the ultimate capacity label is reached only while the
                ' tension switch is also on.
                If MyDrawResults(PileRes.PileTensionULT) Then
                    If GEOULT.MyDetect.IsDetected(MyX, MyY) Then
                        I = GEOULT.Return_IndexAtPixelY(MyY)
                        If I >= 0 Then
                            MyPEN = Pens.Black
                            DrawCrossHair(g, GEOULT.PixelX(I), GEOULT.PixelY(I), MyS, MyPEN)
                            MyText = Math.Round(GEOULT.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
                            DrawAllignedVal(g, GEOULT.PixelX(I), GEOULT.PixelY(I), MyS, MyText, GEOULT.Values(I), MyFontSmall)
                        End If
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PileSerewTorque) Then
                If Torque.MyDetect.IsDetected(MyX, MyY) Then
                    I = Torque.Return_IndexAtPixelY(MyY)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, Torque.PixelX(I), Torque.PixelY(I), MyS, MyPEN)
                        MyText = Math.Round(Torque.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitM
                        DrawAllignedVal(g, Torque.PixelX(I), Torque.PixelY(I), MyS, MyText, Torque.Values(I), MyFontSmall)
                    End If
                End If
            End If
            If MyDrawResults(PileRes.PilesidefrictionF) Then
                If tF_shaft.MyDetect.IsDetected(MyX, MyY) Then
                    I = tF_shaft.Return_IndexAtPixelY(MyY)
                    If I >= 0 Then
                        MyPEN = Pens.Black
                        DrawCrossHair(g, tF_shaft.PixelX(I), tF_shaft.PixelY(I), MyS, MyPEN)
                        ' Side shear values are rounded to two more digits than the other force
                        ' values.
                        MyText = Math.Round(tF_shaft.Values(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF + 2) & MOD_3D_Project.GeneralInfo.UnitS
                        DrawAllignedVal(g, tF_shaft.PixelX(I), tF_shaft.PixelY(I), MyS, MyText, tF_shaft.Values(I), MyFontSmall)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Tests the curves in a fixed order and stops at the first one hit: soil reaction, moment,
        ''' shear, displacement, settlement, allowable capacity, torque, then side shear. The hit
        ''' series gets its detector enabled and its IsActive flag set, and the function returns
        ''' True. If nothing is hit, the result stays False.
        ''' </summary>
        Public Function IsDetected(ByRef MyDrawResults() As Boolean, ByRef MyX As Integer, ByRef MyY As Integer, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
            If MyDrawResults(PileRes.PileLateralSoilReaction) AndAlso SH.MyDetect.IsDetected(MyX, MyY) Then
                SH.MyDetect.IsEnabled = True
                SH.IsActive = True
                IsDetected = True
            Else
                ' The moment detector is cleared before the chain, so it remains enabled only if
                ' the moment curve is the one hit this time.
                M.MyDetect.IsEnabled = False            ' The moment graphic
                If MyDrawResults(PileRes.PileM) AndAlso M.MyDetect.IsDetected(MyX, MyY) Then
                    M.MyDetect.IsEnabled = True
                    M.IsActive = True
                    IsDetected = True
                ElseIf MyDrawResults(PileRes.PileV) AndAlso V.MyDetect.IsDetected(MyX, MyY) Then
                    V.MyDetect.IsEnabled = True
                    V.IsActive = True
                    IsDetected = True
                ElseIf MyDrawResults(PileRes.PileDX) AndAlso DX.MyDetect.IsDetected(MyX, MyY) Then
                    DX.MyDetect.IsEnabled = True
                    DX.IsActive = True
                    IsDetected = True
                ElseIf MyDrawResults(PileRes.PiletSettle) AndAlso DY.MyDetect.IsDetected(MyX, MyY) Then
                    DY.MyDetect.IsEnabled = True
                    DY.IsActive = True
                    IsDetected = True
                ElseIf MyDrawResults(PileRes.PileTension) AndAlso GEOALL.MyDetect.IsDetected(MyX, MyY) Then
                    GEOALL.MyDetect.IsEnabled = True
                    GEOALL.IsActive = True
                    IsDetected = True
                ElseIf MyDrawResults(PileRes.PileSerewTorque) AndAlso Torque.MyDetect.IsDetected(MyX, MyY) Then
                    Torque.MyDetect.IsEnabled = True
                    Torque.IsActive = True
                    IsDetected = True
                ElseIf MyDrawResults(PileRes.PilesidefrictionF) AndAlso tF_shaft.MyDetect.IsDetected(MyX, MyY) Then
                    tF_shaft.MyDetect.IsEnabled = True
                    tF_shaft.IsActive = True
                    IsDetected = True
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns True at the first series in a fixed list whose detector enabled flag differs
        ''' from an active flag. If none differ, the Boolean result stays False.
        ''' </summary>
        Public Function ChangeIsDetected(ByRef MyDrawResults() As Boolean, ByRef MyX As Integer, ByRef MyY As Integer) As Boolean
            If M.MyDetect.IsEnabled <> M.IsActive Then
                Return True
            ElseIf DX.MyDetect.IsEnabled <> DX.IsActive Then
                Return True
            ElseIf DY.MyDetect.IsEnabled <> DX.IsActive Then
                Return True
            ElseIf V.MyDetect.IsEnabled <> V.IsActive Then
                Return True
            ElseIf P.MyDetect.IsEnabled <> P.IsActive Then
                Return True
            ElseIf GEOALL.MyDetect.IsEnabled <> GEOALL.IsActive Then
                Return True
            ElseIf Torque.MyDetect.IsEnabled <> Torque.IsActive Then
                Return True
            ElseIf tF_shaft.MyDetect.IsEnabled <> tF_shaft.IsActive Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Draws an X of two diagonals through the point. S / 2 is a floating division converted
        ''' back to Integer, so S = 10 and Xo = 100 give X1 = 95 and X2 = 105.
        ''' </summary>
        Private Sub DrawCrossHair(ByRef g As Graphics, ByRef Xo As Integer, ByRef Yo As Integer, ByRef S As Integer, ByRef MyPEN As Pen)
            Dim X1 As Integer = Xo - S / 2, Y1 As Integer = Yo - S / 2, X2 As Integer = Xo + S / 2, Y2 As Integer = Yo + S / 2
            g.DrawLine(MyPEN, X1, Y1, X2, Y2)
            g.DrawLine(MyPEN, X1, Y2, X2, Y1)
        End Sub
        ''' <summary>
        ''' Places the label on the side matching the value's sign. A value of exactly zero draws no
        ''' text.
        ''' </summary>
        Private Sub DrawAllignedVal(ByRef g As Graphics, ByRef Xo As Integer, ByRef Yo As Integer, ByRef S As Integer, ByRef MyS As String, ByRef MyVAL As Double, ByRef MyFont As Font)
            Dim X1 As Integer = Xo - S / 2, Y1 As Integer = Yo - S / 2, X2 As Integer = Xo + S / 2, Y2 As Integer = Yo + S / 2
            ' For a positive value, the text starts 3 pixels right of the cross. With S = 10 that
            ' is Xo + 8, and its top sits at Yo - 5.
            If MyVAL > 0 Then
                X2 = X2 + 3
                g.DrawString(MyS, MyFont, Brushes.Black, X2, Y1)
            End If
            If MyVAL < 0 Then
                ' For a negative value, the text width is measured so the label ends 5 pixels left
                ' of the cross, keeping it clear of the X.
                Dim SL As Integer = g.MeasureString(MyS, MyFont).Width
                X1 = X1 - SL - 5
                g.DrawString(MyS, MyFont, Brushes.Black, X1, Y1)
            End If
        End Sub

    End Class

End Module
