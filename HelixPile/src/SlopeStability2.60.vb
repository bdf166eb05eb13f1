' Draws a slice's force polygon into a correlation value picker as a chain of labelled two-point
' curves, one for each force term. One pair of coordinate arrays is reused throughout: index 1
' holds a segment's start and index 0 its end, and before each chained segment the previous end is
' copied into the start, so each vector is drawn tip to tail from where the last one stopped. The
' weight, normal and U_p segments are always drawn. The others appear only when their value is
' nonzero, and shear only when it is positive. The U and Sp segments restart at the origin instead
' of chaining, and the axis and graph titles are set at the end.
Partial Module SlopeStability2
    Partial Public Class Slice



        ''' <summary>
        ''' Reads values from aGrainLine and aSAR and writes only to aCVP, where aSAR supplies the
        ''' Material, Panel and Grade text. Curves are appended in the fixed order of the blocks
        ''' below, so that order is also the order of the polygon's sides.
        ''' </summary>
        Public Sub GenerateSliceForcePolygon(ByRef aCVP As correlationControl.CorrelationValuePicker, ByRef aGrainLine As Slice, ByRef aSAR As ProjectInfoHelper.ProjectInfo2)
            Dim CurvePoints_X(2) As Double
            Dim CurvePoints_Y(2) As Double


            Dim TempAngle As Double
            Dim aPointIndex As Integer
            Dim TempString As String
            ' Suffix appended to every curve label and axis title; for example, Material M1 and
            ' Panel 3 give " (M1_3)".
            TempString = " (" & aSAR.Material & "_" & aSAR.Panel & ")"
            ' Used as radians by Math.Sin and Math.Cos in the U and Sp segments.
            TempAngle = aGrainLine.ForceInclination


            ' Base angle in radians; it sets the U_p and V directions and is shown in degrees in
            ' the title.
            Dim SlopeAdjustment As Double = aGrainLine.BaseAngle
            ' The first segment runs from (0, LoadFactor) down to the origin, so the chain that
            ' follows starts at (0,0).
            CurvePoints_X(1) = 0
            CurvePoints_Y(1) = aGrainLine.LoadFactor
            CurvePoints_X(0) = 0
            CurvePoints_Y(0) = 0
            Dim TempCC As New correlationControl.GraphCurve("W=" & Math.Round(aGrainLine.LoadFactor, 2) & TempString, Color.Violet, CurvePoints_X, CurvePoints_Y)
            TempCC.Width = 1
            aCVP.addCurve(TempCC)
            Dim TitleText As String


            'Water in tailings weight
            If aGrainLine.ExternalForceB <> 0 Then
                ' Vertical step downward by ExternalForceB from the current end; x is unchanged.
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1)
                CurvePoints_Y(0) = CurvePoints_Y(1) - aGrainLine.ExternalForceB
                Dim UWGraph As New correlationControl.GraphCurve(("UW=" & Math.Round(aGrainLine.ExternalForceB, 2) & TempString), Color.DarkGreen, CurvePoints_X, CurvePoints_Y)
                UWGraph.Width = 2
                aCVP.addCurve(UWGraph)
            End If


            'Water in crest weight
            If aGrainLine.HorizontalDelta <> 0 Then
                ' Horizontal step that moves the end left by HorizontalDelta at constant height.
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1) - aGrainLine.HorizontalDelta
                CurvePoints_Y(0) = CurvePoints_Y(1)
                Dim UWGraph As New correlationControl.GraphCurve(("TW=" & Math.Round(aGrainLine.HorizontalDelta, 2) & TempString), Color.DarkGreen, CurvePoints_X, CurvePoints_Y)
                UWGraph.Width = 2
                aCVP.addCurve(UWGraph)
            End If

            'Add Phreatic Force
            If aGrainLine.ExternalLoad <> 0 Then
                ' Restarts at the origin rather than chaining, pointing along the inclination; for
                ' example, U=10 and ForceInclination=π/6 put the end at (-5, -8.66). Later chained
                ' segments continue from this end, not from the UW or TW tip.
                CurvePoints_X(1) = 0
                CurvePoints_Y(1) = 0
                CurvePoints_X(0) = -Math.Sin(TempAngle) * aGrainLine.ExternalLoad
                CurvePoints_Y(0) = -Math.Cos(TempAngle) * aGrainLine.ExternalLoad
                Dim PhreaticGraph As New correlationControl.GraphCurve(("U=" & Math.Round(aGrainLine.ExternalLoad, 2) & TempString), Color.Blue, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(PhreaticGraph)
            End If


            'Add Seepage Force
            If aGrainLine.AuxiliaryLoad <> 0 Then
                ' Also restarts at the origin with the same inclination, so when both U and Sp are
                ' nonzero the chain continues from the Sp tip and the U tip is left behind.
                CurvePoints_X(1) = 0
                CurvePoints_Y(1) = 0
                CurvePoints_X(0) = -Math.Sin(TempAngle) * aGrainLine.AuxiliaryLoad
                CurvePoints_Y(0) = -Math.Cos(TempAngle) * aGrainLine.AuxiliaryLoad
                Dim SeepageForceGraph As New correlationControl.GraphCurve(("Sp=" & Math.Round(aGrainLine.AuxiliaryLoad, 2) & TempString), Color.BlueViolet, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(SeepageForceGraph)
            End If

            If aGrainLine.Kappa <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Leftward step by Kappa; reading index 0 here gives the same start as index 1,
                ' because of the copy just above.
                CurvePoints_X(0) = CurvePoints_X(0) - aGrainLine.Kappa
                CurvePoints_Y(0) = CurvePoints_Y(1)
                TempCC = New correlationControl.GraphCurve(("Fp=" & Math.Round(aGrainLine.Kappa, 2) & TempString), Color.LightBlue, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If
            If aGrainLine.BottomShift <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Leftward horizontal step by BottomShift.
                CurvePoints_X(0) = CurvePoints_X(1) - aGrainLine.BottomShift
                CurvePoints_Y(0) = CurvePoints_Y(1)
                TempCC = New correlationControl.GraphCurve(("Fw=" & Math.Round(aGrainLine.BottomShift, 2) & TempString), Color.BurlyWood, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If

            'Reinforcement Force
            If aGrainLine.LeftLoad <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1)
                ' Steps down by LeftLoad times DR_Side, and the label shows that same negated
                ' product, so the sign shown matches the direction drawn.
                CurvePoints_Y(0) = CurvePoints_Y(1) - aGrainLine.LeftLoad * aGrainLine.DR_Side
                TempCC = New correlationControl.GraphCurve(("Fr=" & Math.Round(-aGrainLine.LeftLoad * aGrainLine.DR_Side, 2) & TempString), Color.BurlyWood, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If

            ' The normal force is always drawn, as a zero-length segment when Area is zero. Its
            ' direction is (sin α, cos α); for Area=10 and α=π/6 the end moves by (5, 8.66).
            CurvePoints_X(1) = CurvePoints_X(0)
            CurvePoints_Y(1) = CurvePoints_Y(0)
            CurvePoints_X(0) = CurvePoints_X(1) + aGrainLine.Area * Math.Sin(aGrainLine.BaseAngle)
            CurvePoints_Y(0) = CurvePoints_Y(1) + aGrainLine.Area * Math.Cos(aGrainLine.BaseAngle)
            TempCC = New correlationControl.GraphCurve(("N=" & Math.Round(aGrainLine.Area, 2) & TempString), Color.Black, CurvePoints_X, CurvePoints_Y)
            TempCC.Width = 2
            aCVP.addCurve(TempCC)

            If aGrainLine.ForwardIncrement <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Rightward horizontal step by ForwardIncrement.
                CurvePoints_X(0) = CurvePoints_X(1) + aGrainLine.ForwardIncrement
                CurvePoints_Y(0) = CurvePoints_Y(1)
                TempCC = New correlationControl.GraphCurve(("dW=" & Math.Round(aGrainLine.ForwardIncrement, 2) & TempString), Color.Cyan, CurvePoints_X, CurvePoints_Y)

                aCVP.addCurve(TempCC)
            End If

            If aGrainLine.ExtraLoadX <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Rightward horizontal step by ExtraLoadX.
                CurvePoints_X(0) = CurvePoints_X(1) + aGrainLine.ExtraLoadX
                CurvePoints_Y(0) = CurvePoints_Y(1)
                TempCC = New correlationControl.GraphCurve(("Pw=" & Math.Round(aGrainLine.ExtraLoadX, 2) & TempString), Color.Brown, CurvePoints_X, CurvePoints_Y)

                aCVP.addCurve(TempCC)
            End If

            If aGrainLine.InterSliceForceLeft <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1)
                ' Steps up by InterSliceForceLeft times DR_Side, so a negative DR_Side flips it
                ' downward.
                CurvePoints_Y(0) = CurvePoints_Y(1) + aGrainLine.InterSliceForceLeft * aGrainLine.DR_Side
                TempCC = New correlationControl.GraphCurve(("Fw=" & Math.Round(aGrainLine.InterSliceForceLeft * aGrainLine.DR_Side, 2) & TempString), Color.BurlyWood, CurvePoints_X, CurvePoints_Y)

                aCVP.addCurve(TempCC)
            End If

            CurvePoints_X(1) = CurvePoints_X(0)
            CurvePoints_Y(1) = CurvePoints_Y(0)
            ' Always drawn. The x step takes the absolute horizontal component times DR_Side, so
            ' its direction depends only on DR_Side, while the y step keeps the sign of
            ' EffectiveForce·sin α. For example, EffectiveForce=-4, α=π/6 and DR_Side=1 move x by
            ' +3.46 and y by +2.
            CurvePoints_X(0) = CurvePoints_X(1) + Math.Abs(aGrainLine.EffectiveForce * Math.Cos(SlopeAdjustment)) * aGrainLine.DR_Side
            CurvePoints_Y(0) = CurvePoints_Y(1) - aGrainLine.EffectiveForce * Math.Sin(SlopeAdjustment) * aGrainLine.DR_Side
            TempCC = New correlationControl.GraphCurve(("U_p=" & Math.Round(aGrainLine.EffectiveForce, 2) & TempString), Color.Red, CurvePoints_X, CurvePoints_Y)

            aCVP.addCurve(TempCC)
            aPointIndex = aPointIndex

            ' Only positive shear is drawn, and it uses the same (sin α, cos α) direction as N.
            If aGrainLine.BaseShearForce > 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1) + aGrainLine.BaseShearForce * Math.Sin(SlopeAdjustment)
                CurvePoints_Y(0) = CurvePoints_Y(1) + aGrainLine.BaseShearForce * Math.Cos(SlopeAdjustment)
                TempCC = New correlationControl.GraphCurve(("V=" & Math.Round(aGrainLine.BaseShearForce, 2) & TempString), Color.Blue, CurvePoints_X, CurvePoints_Y)
                TempCC.Width = 2
                aCVP.addCurve(TempCC)
            End If

            If aGrainLine.BottomWaterForce <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1)
                ' Vertical step downward by BottomWaterForce.
                CurvePoints_Y(0) = CurvePoints_Y(1) - aGrainLine.BottomWaterForce
                TempCC = New correlationControl.GraphCurve(("Fv=" & Math.Round(aGrainLine.BottomWaterForce, 2) & TempString), Color.Orange, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If

            If aGrainLine.Nu <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Rightward horizontal step by Nu.
                CurvePoints_X(0) = CurvePoints_X(1) + aGrainLine.Nu
                CurvePoints_Y(0) = CurvePoints_Y(1)
                TempCC = New correlationControl.GraphCurve(("dV=" & Math.Round(aGrainLine.Nu, 2) & TempString), Color.Orange, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If
            If aGrainLine.Bearing <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Rightward horizontal step by Bearing.
                CurvePoints_X(0) = CurvePoints_X(1) + aGrainLine.Bearing
                CurvePoints_Y(0) = CurvePoints_Y(1)
                TempCC = New correlationControl.GraphCurve(("Qu=" & Math.Round(aGrainLine.Bearing, 2) & TempString), Color.DarkRed, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If
            If aGrainLine.ExtraLoadY3 <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                CurvePoints_X(0) = CurvePoints_X(1)
                ' Vertical step upward by ExtraLoadY3.
                CurvePoints_Y(0) = CurvePoints_Y(1) + aGrainLine.ExtraLoadY3
                TempCC = New correlationControl.GraphCurve(("Fr=" & Math.Round(aGrainLine.ExtraLoadY3, 2) & TempString), Color.DarkRed, CurvePoints_X, CurvePoints_Y)
                aCVP.addCurve(TempCC)
            End If


            If aGrainLine.BoundaryPressure <> 0 Then
                CurvePoints_X(1) = CurvePoints_X(0)
                CurvePoints_Y(1) = CurvePoints_Y(0)
                ' Closing segment that returns horizontally to x=0 at the current height;
                ' BoundaryPressure only gates and labels it and does not set its length.
                CurvePoints_X(0) = 0
                CurvePoints_Y(0) = CurvePoints_Y(1)

                Dim PhreaticGraph As New correlationControl.GraphCurve(("Q=" & Math.Round(aGrainLine.BoundaryPressure, 2) & TempString), Color.Green, CurvePoints_X, CurvePoints_Y)


                aCVP.addCurve(PhreaticGraph)
            End If


            ' The axis titles carry the same Material_Panel suffix as the curve labels.
            aCVP.XAxisTitle = "Length" & TempString
            aCVP.YAxisTitle = "Height" & TempString
            ' Converts the base and friction angles from radians to degrees for display, so
            ' α=0.5236 shows as 30, and rounds cohesion to two places.
            TitleText = "Fr:" & aGrainLine.Index & ", α:" & Math.Round((SlopeAdjustment * 180) / Math.PI, 3) & ", θ: " & Math.Round(aGrainLine.FrictionAngle * 180 / Math.PI, 3) & ", c: " & Math.Round(aGrainLine.Cohesion2, 2) & " (" & aSAR.Grade

            ' Deviation and Dp are appended to the title only when nonzero, each followed by the
            ' Material_Panel suffix.
            If aGrainLine.Deviation <> 0 Then
                TitleText = TitleText & ", dm=" & Math.Round(aGrainLine.Deviation, 2) & TempString
            End If
            If aGrainLine.Dp <> 0 Then
                TitleText = TitleText & ", dp=" & Math.Round(aGrainLine.Dp, 2) & TempString
            End If
            aCVP.GraphTitle = TitleText
        End Sub

    End Class


End Module
