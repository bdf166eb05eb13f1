Partial Friend Module SlopeStability


    ''' <summary>
    ''' Sets kprankine and its label kpString from a friction angle given in degrees. When
    ''' UseCoefficientRadio is False the closed-form Rankine passive coefficient is used. Otherwise
    ''' Stage.CoeffType 1 selects Caquot_Kp and any other value selects Kp_ButteeTable.
    ''' </summary>
    Public Sub PAR_SetKpRankineBase(ByRef UseCoefficientRadio As Boolean, ByRef Stage As StageSettings, ByRef frictionAngle As Double, ByRef kprankine As Double, ByRef kpString As String)

        If UseCoefficientRadio = False Then
            ' The angle is converted to radians before Math.Sin; 30° gives (1 + 0.5) / (1 − 0.5) =
            ' 3. The denominator approaches zero as the angle nears 90°.
            kprankine = (1 + Math.Sin(frictionAngle * Math.PI / 180)) / (1 - Math.Sin(frictionAngle * Math.PI / 180))
            kpString = EarthPressure.GetKpString("Kp = ", frictionAngle, 0, 0, 0, 0, True)
        Else
            Select Case Stage.CoeffType
                Case 1
                    kprankine = EarthPressure.Caquot_Kp(frictionAngle, 0, 0, False, False)
                    ' ChrW(913), the Greek capital Alpha, prefixes the label on both table-based
                    ' branches but not on the closed-form one.
                    kpString = EarthPressure.GetKpString(ChrW(913) & "Kp = ", frictionAngle, 0, 0, 0, 0, True)
                Case Else
                    kprankine = EarthPressure.Kp_ButteeTable(0, 0, frictionAngle, False, True)
                    kpString = EarthPressure.GetKpString(ChrW(913) & "Kp = ", frictionAngle, 0, 0, 0, 0, True)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Returns the average inclination of the ground between a start point and the point where a
    ''' passive wedge line reaches the surface, or 0 when there is no wedge. The result is written
    ''' by Find_SurfacePointIntersect through this function's own return variable, which is passed
    ''' ByRef as AvergeAngle.
    ''' </summary>
    Public Function Find_AverageWedgeAngle(ByRef MaxIndex As Integer, ByRef Stage As StageSettings, ByRef NodeIndex As Integer, ByRef Wall As RetainingWall, ByVal PassiveAngle As Double, ByRef layerIndex As Double, ByRef ActiveGeometry As BoringHelpers.Boring, ByRef uMesh As ProjectInfoHelper.ProjectInfo2, ByRef Project As ProjectModel) As Double

        Dim Xint, Yint, DistSpalla As Double
        Dim rev As Boolean
        Dim X0, Yo, FoundGwt As Double
        Dim tmpangle As Double

        Find_AverageWedgeAngle = 0
        tmpangle = PassiveAngle
        rev = True
        ' By default the start is the wall X at the elevation of the last left-surface point,
        ' searched in reverse. NodeIndex 1 switches to the first right-surface point and searches
        ' forward.
        X0 = Wall.X
        Yo = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(0)).Y

        If NodeIndex = 1 Then
            rev = False
            X0 = Stage.RightSurface(0).X
            Yo = Stage.RightSurface(0).Y
        End If

        ' Any exception, for example from a layer index outside Layers, is swallowed. The function
        ' then returns 0 unless the intersection call had already written its angle.
        Try
            ' The wedge base is the wall bottom when layerIndex is the last layer, otherwise the
            ' elevation of the next layer.
            If ActiveGeometry.Nlayers() = layerIndex Then
                FoundGwt = Stage.WallBottomActive
            Else
                FoundGwt = ActiveGeometry.Layers(CInt(layerIndex + 1)).EL
            End If
            ' A base at or above the start elevation leaves no wedge, so the angle stays 0.
            If FoundGwt >= Yo Then
                Find_AverageWedgeAngle = 0
            Else
                ' The line is inclined at 45° plus half the passive angle, so a PassiveAngle of 30
                ' is passed as 60.
                Find_SurfacePointIntersect(MaxIndex, Stage, Wall, tmpangle / 2 + 45, rev, X0, FoundGwt, uMesh, Xint, Yint, DistSpalla, Find_AverageWedgeAngle, Project)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Casts a straight line from (X0, GroundWaterTable) to the ground surface. It returns the hit
    ''' point in Xint/Yint, a length-weighted elevation in DistanzaSpalla and the inclination in
    ''' degrees in AvergeAngle. When no hit is found it falls back to X0, the surface elevation
    ''' there, and a zero angle.
    ''' </summary>
    Public Sub Find_SurfacePointIntersect(ByRef MaxIndex As Integer, ByRef Stage As StageSettings, ByRef Wall As RetainingWall, ByRef Angle As Double, ByRef reverse As Boolean, ByRef X0 As Double, ByRef GroundWaterTable As Double, ByRef uMesh As ProjectInfoHelper.ProjectInfo2, ByRef Xint As Double, ByRef Yint As Double, ByRef DistanzaSpalla As Double, ByRef AvergeAngle As Double, ByRef Project As ProjectModel)

        Dim DL, Lcum, AvTotale As Double
        Dim GeoX(), Geoy() As Double
        Dim lineSlope As Double
        Dim Icount, ICsup, ICinf, ICstart As Integer
        Dim xi, yj As Double
        Dim xLoop, xtmp, ytmp, YsurfaceStart As Double

        YsurfaceStart = SurfaceCalculations.Y_Surface(MaxIndex, X0, Stage, Wall, Project, False)
        If reverse Then
            ' Reverse uses tan(Angle + 45°) and forward uses tan(45° − Angle); with Angle 60 these
            ' are about −3.73 and −0.27.
            lineSlope = Math.Tan(Angle * Math.PI / 180 + Math.PI / 4)
        Else
            lineSlope = Math.Tan(Math.PI / 4 - Angle * Math.PI / 180)
        End If

        'Determino geometria di superficie partendo dal nodo attivo della mesh
        Dim Analysis As New SlopeAnalysis
        ' GeoX/Geoy receive the stage's ground surface polyline. The containment search below only
        ' finds X0 when X ascends along it.
        Call Analysis.SetGroundSurfaceArrayStage(MaxIndex, Stage, Wall, GeoX, Geoy, True, uMesh)


        ' Despite its name, xLoop holds an elevation: the surface Y at X0. It is the start height
        ' of the forward walk and the reference height for the angle.
        xLoop = YsurfaceStart
        If StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X0, GroundWaterTable, lineSlope, xi, yj, GeoX, Geoy, reverse, ICsup, ICinf) Then
            Xint = xi
            Yint = yj
            ' Ordering the two segment indices lets the walks below run from the lower to the
            ' higher index whichever way the line was cast.
            If ICsup > ICinf Then
                SwapValues(ICsup, ICinf)
            End If
            For Icount = 0 To GeoX.GetUpperBound(0) - 1
                ' Finds the segment whose X range contains X0; its index is where the reverse walk
                ' stops and the forward walk starts.
                If (X0 >= GeoX(Icount) = True) And X0 < GeoX(Icount + 1) Then
                    ICstart = Icount
                    If GeoX(Icount) = GeoX(Icount + 1) Then
                        xLoop = Math.Min(Geoy(Icount), Geoy(Icount + 1))
                        If reverse Then Exit For
                        ICstart = Icount + 1
                    End If
                    Exit For
                End If
            Next
            ' The reverse walk runs from the hit point through vertices ICsup+1 to ICstart. It
            ' adds each piece's length, and that length times the mean of Yint and the piece's
            ' start elevation.
            If reverse Then
                xtmp = Xint
                ytmp = Yint
                For Icount = ICsup To ICstart - 1
                    DL = LineLength(xtmp, ytmp, GeoX(Icount + 1), Geoy(Icount + 1))
                    Lcum = Lcum + DL
                    AvTotale = AvTotale + DL * (Yint + ytmp) / 2

                    xtmp = GeoX(Icount + 1)
                    ytmp = Geoy(Icount + 1)
                Next
            Else
                ' The forward walk runs from (X0, xLoop) vertex by vertex. It stops at the first
                ' vertex lying beyond Xint, where the last piece ends at the hit point instead.
                xtmp = X0
                ytmp = xLoop
                For Icount = ICstart To ICinf - 1
                    If Xint < GeoX(Icount + 1) Then
                        DL = LineLength(xtmp, ytmp, Xint, Yint)
                        Lcum = Lcum + DL
                        AvTotale = AvTotale + DL * (Yint + ytmp) / 2
                        Exit For

                    Else
                        DL = LineLength(xtmp, ytmp, GeoX(Icount + 1), Geoy(Icount + 1))
                        Lcum = Lcum + DL
                        AvTotale = AvTotale + DL * (Yint + ytmp) / 2

                        xtmp = GeoX(Icount + 1)
                        ytmp = Geoy(Icount + 1)
                    End If
                Next
            End If
            ' Length-weighted mean: two pieces of length 2 and 3 with weighted terms 20 and 36
            ' give 56 / 5 = 11.2.
            DistanzaSpalla = AvTotale / Lcum
            ' The rise from xLoop to Yint is taken over the horizontal distance; a rise of 4 over
            ' a run of 4 gives 45°.
            AvergeAngle = Math.Atan((Yint - xLoop) / Math.Abs(X0 - Xint)) * 180 / Math.PI
        Else
            Xint = X0
            Yint = YsurfaceStart
            DistanzaSpalla = Yint
            AvergeAngle = 0
        End If

    End Sub

End Module
