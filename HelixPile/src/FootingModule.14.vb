Partial Module FootingModule
    Partial Public Class Footing
        ' half length of the line drawn both ways through a pile head to find whether it crosses the cap's plan (longer than any cap)
        Private NotInheritable Class RES3
            ''' <summary>
            ''' Declared as Single but only read inside Double arithmetic in IsWithinZone, where it
            ''' is added to and subtracted from the head coordinates along the head direction.
            ''' </summary>
            Public Const NULL_SINGLE As Single = 99999
        End Class



        ''' <summary>
        ''' Returns the Ng factor picked by nq and writes the matching formula lines into eg under
        ''' the "Ng" or "KSI" keys. A positive iq_OR_Kq is only a gate, except in case 1, where it
        ''' is also the divisor. Cases 0, 2 and 3 share Xsi = (2 + CT/Sp)/(1 + CT/Sp) as the
        ''' exponent base. For example, CT/Sp = 0 gives 2 and CT/Sp = 1 gives 1.5.
        ''' </summary>
        Public Function FOOT_Fgi(ByVal nq As Integer, ByRef fi As Double, ByVal iq_OR_Kq As Double, ByRef CT As Double, ByRef Sp As Double, ByRef dl1 As Double, ByRef dB As Double, ByRef PHI1 As Double, ByRef PHI2 As Double, ByRef eg As FormulaFormatting.FractionBuilder) As Double
            ' The default of 1 is what is returned for a non-positive iq_OR_Kq and for any nq
            ' other than 0 to 3.
            FOOT_Fgi = 1
            If iq_OR_Kq > 0 Then
                Select Case nq
                    Case 1
                        ' Worked value: fi = 30 and iq_OR_Kq = 90 give (1 - 1/3)^2 = 0.444.
                        FOOT_Fgi = (1 - fi / iq_OR_Kq) ^ 2
                        eg.Add_SimpleEqual(, "Ng=(1-θ/90)^n", "Ng=(1-" & GeometryHelpers.CaptionText & "/90)^" & GeometryHelpers.ConfigTextTwo & "=" & Math.Round(FOOT_Fgi, 3), "Ng")
                    Case 0
                        ' Unlike case 2, Xsi is used unclamped here.
                        Dim Xsi As Double = (2 + CT / Sp) / (1 + CT / Sp)
                        ' dl1 goes straight into Math.Tan, so it must be in radians. Example:
                        ' tan(dl1) = 0.2 and Xsi = 2 give 0.8^3 = 0.512.
                        FOOT_Fgi = (1 - Math.Tan(dl1)) ^ (Xsi + 1)
                        eg.Add_SimpleEqual("KSI", "", "KSI=" & Math.Round(Xsi, 3), "Ng")
                        eg.Add_SimpleEqual(, , "Ng=" & GeometryHelpers.ConfigTextThirteen & "=" & Math.Round(FOOT_Fgi, 3), "Ng")

                    Case 2

                        Dim Xsi As Double = (2 + CT / Sp) / (1 + CT / Sp)

                        ' Only this case clamps Xsi to the range 2 to 15. A computed 1.5 becomes
                        ' 2, and 20 becomes 15.
                        Xsi = Math.Min(Math.Max(Xsi, 2), 15)
                        eg.Add_SimpleEqual("KSI", "", "KSI=" & Math.Round(Xsi, 3), "KSI")
                        ' The tangent is scaled by 0.75 before the subtraction. With tan(dl1) =
                        ' 0.2 and Xsi = 2 the result is 0.85^3 = 0.614.
                        FOOT_Fgi = (1 - 0.75 * Math.Tan(dl1)) ^ (Xsi + 1)
                        eg.Add_SimpleEqual(, , "Ng=" & GeometryHelpers.ConfigTextThirteen & "=" & Math.Round(FOOT_Fgi, 3), "Ng")
                    Case 3
                        ' If anything in this case throws, the factor becomes 0 instead of
                        ' propagating the exception.
                        Try
                            Dim Xsi As Double = (2 + CT / Sp) / (1 + CT / Sp)
                            eg.Add_SimpleEqual("KSI", "", "KSI=" & Math.Round(Xsi, 3), "Ng")

                            ' dB and PHI1 enter as absolute values and PHI2 as given. Example: dB
                            ' = 0.1, PHI1 = 0.3, PHI2 = 0.2 and Xsi = 2 give (1 - 0.1/0.5)^3 =
                            ' 0.512.
                            FOOT_Fgi = (1 - (Math.Abs(dB)) / (Math.Abs(PHI1) + PHI2)) ^ (Xsi + 1)
                            eg.Add_SimpleEqual(, , "Ng=(1-(3 " & GeometryHelpers.ConfigTextSeven & "3I / 3I d² + dl1 I)^(KSI+1)=" & Math.Round(FOOT_Fgi, 3), "Ng")

                        Catch er As Exception
                            FOOT_Fgi = 0
                        End Try

                End Select
                ' Floors every selected case at zero before returning.
                FOOT_Fgi = Math.Max(FOOT_Fgi, 0)
            Else
                ' The non-positive branch only records "Ng=1" and keeps the default result.
                eg.Add_SimpleEqual(, , "Ng=1", "Ng")
            End If

        End Function

        ''' <summary>
        ''' Takes the solver point's global X and Y and the angle produced by GeometryHelpers.DEG
        ''' from pp.RES.ntf, passes them through GetTransformedCoordinates, and returns only the x
        ''' of the resulting vertex.
        ''' </summary>
        Public Function GetProjectedXCoordinateToDSlocalXaxis(ByRef pp As WallAnalysis.WallSolver) As Double
            Dim vbp As New DeepExLink.Vertex
            Dim xp As Double = pp.XCoordinate()
            Dim yp As Double = pp.YCoordinate()
            Dim rd As Double = GeometryHelpers.DEG(pp.RES.ntf)
            vbp = GetTransformedCoordinates(xp, yp, rd)
            Return vbp.x
        End Function

        ''' <summary>
        ''' Names the new pile from the current count: with 3 piles, pp is 2 and the name is "Pile
        ''' 4". When piles exist, the last one is copied onto the new pile, which overwrites the
        ''' defaults set here. The very first pile instead gets a single Lsection whose first
        ''' argument depends on the unit system.
        ''' </summary>
        Public Sub AddPile(ByRef r As CountryLookup.ProjectModel)
            Dim newPile As New FootingPile
            Dim pp As Integer = Piles.Count - 1
            newPile.Element.MyPile.Name = "Pile " & pp + 2
            newPile.Element.MyPile.Type = 1
            newPile.Element.MyPile.GeneralType = 0
            newPile.Element.MyPile.Angle = 99999
            If Piles.Count > 0 Then
                ' The copy also overwrites the name, so the name is assigned again after it.
                Piles(pp).Copy(newPile)
                newPile.Element.MyPile.Name = "Pile " & pp + 2
            Else
                Dim xp As New HelixPile.Lsection(If(CountryLookup.GeneralInfo().UnitSystem > 0, 85.0, 195.0), 0)
                newPile.Element.MyPile.Li.Add(xp)
            End If
            ' Rebuilds the detailed section only after the copy or the default Lsection is in
            ' place, then appends the pile.
            newPile.ResetDetailedSection(r)
            Piles.Add(newPile)
        End Sub

        ''' <summary>
        ''' Follows the same numbering as the other overload ("Jet Grout n+1" for n piles). For an
        ''' empty list, the element comes from nvPile.Anchors3(0), so Anchors3 must hold at least
        ''' one entry.
        ''' </summary>
        Public Sub AddPile(ByRef nvPile As SummaryTableBuilder.DesignSection, ByRef r As CountryLookup.ProjectModel)
            Dim nvp As New FootingPile
            Dim pp As Integer = Piles.Count - 1
            nvp.Element.MyPile.Name = "Jet Grout " & pp + 2
            nvp.Element.MyPile.Type = 1
            nvp.Element.MyPile.GeneralType = 0
            nvp.Element.MyPile.Angle = 99999
            If Piles.Count > 0 Then
                Piles(pp).Copy(nvp)
                nvp.Element.MyPile.Name = "Jet Grout " & pp + 2
            Else

                nvPile.Anchors3(0).Copy(nvp.Element, False, True)
                nvp.Element.MyPile.Name = "Jet Grout " & pp + 2
            End If
            nvp.ResetDetailedSection(r)
            Piles.Add(nvp)
        End Sub

        ''' <summary>
        ''' Clones the template pile at the given global position. It keeps both the global X, Y and
        ''' Z and the local coordinates derived from the footing centre and THETA, so ResetPileXYZ
        ''' can later rebuild the global values.
        ''' </summary>
        Public Sub AddPile(ByRef x As Double, ByRef y As Double, ByRef oen As FootingPile, ByRef r As CountryLookup.ProjectModel)
            Dim nvp As New FootingPile
            oen.Copy(nvp)
            nvp.ResetDetailedSection(r)
            nvp.Element.MyPile.X = x
            nvp.Element.MyPile.Y = y
            nvp.Element.MyPile.Z = BaseElevation
            '' transform coordinates to local system
            Dim xin(0) As Double
            Dim yin(0) As Double
            xin(0) = x
            yin(0) = y
            ' The helper works on arrays, so one-element arrays carry the single point. They are
            ' converted relative to CenterX, CenterY and THETA with the flag True.
            GeometryHelpers.TransformCoordinatesXref(xin, yin, Me.CenterX, Me.CenterY, THETA, True)
            nvp.localX = xin(0)
            nvp.localY = yin(0)

            ' Computed before the Add, so a footing holding 4 piles names the new one "Node5".
            Dim pp As Integer = Piles.Count + 1

            nvp.Element.MyPile.Name = "Node" & pp

            Piles.Add(nvp)

        End Sub

        ''' <summary>
        ''' Rebuilds each pile's global position from its local offset. The offset is rotated about
        ''' the origin by THETA, then shifted by the centre, and the plan angle is THETA plus the
        ''' pile's own localROT. Example: THETA = 0, centre (10,5) and local (2,-1) give (12,4) with
        ''' AnglePlan equal to localROT.
        ''' </summary>
        Public Sub ResetPileXYZ(ByRef r As CountryLookup.ProjectModel)
            If Piles.Count = 0 Then Exit Sub
            For c As Integer = 0 To Piles.Count - 1
                ' The same radian value is recomputed on every pass, and it is only used when
                ' THETA is non-zero.
                Dim ba As Double = GeometryHelpers.ToRadians(THETA)

                Dim lx As Double = Piles(c).localX
                Dim ly As Double = Piles(c).localY

                If THETA <> 0 Then
                    GeometryHelpers.Rotate_Coordinates(lx, ly, 0, 0, ba)
                End If
                Piles(c).Element.MyPile.X = CenterX + lx
                Piles(c).Element.MyPile.Y = CenterY + ly
                Piles(c).Element.MyPile.Z = BaseElevation
                Piles(c).Element.MyPile.AnglePlan = THETA + Piles(c).localROT
                ' The detailed section is rebuilt after the new coordinates and angle are set.
                Piles(c).ResetDetailedSection(r)
            Next
        End Sub

        ''' <summary>
        ''' Unlike ResetPileXYZ, this leaves every coordinate and angle as it is and only rebuilds
        ''' each pile's detailed section.
        ''' </summary>
        Public Sub ResetPileDetailedSection(ByRef r As CountryLookup.ProjectModel)
            For c As Integer = 0 To Piles.Count - 1

                Piles(c).ResetDetailedSection(r)
            Next
        End Sub

        ''' <summary>
        ''' With JOINTLO set, only piles whose global Y lies within yMin..yMax (both ends included)
        ''' are drawn. Otherwise every pile is drawn. The footing's THETA is passed to each pile's
        ''' DrawSide.
        ''' </summary>
        Public Sub DrawSideViewPiles(ByRef ct As System.Drawing.Graphics, ByRef i As GraphDrawing2.GraphSettings, ByVal scala As Integer, ByVal XD As Double, ByVal YD As Double, ByRef im As ProjectInfoHelper.ProjectInfo2, ByRef dss As List(Of Object), ByRef cont() As MOD_Helical.Helical_Anchor, ByVal ISCAD As Boolean, ByRef conète As Integer, ByRef OTR As Font, ByRef Y As Integer, ByRef JOINTLO As Boolean, ByRef yMin As Double, ByRef yMax As Double, ByVal SHEARWALL As Boolean)
            If JOINTLO = True Then
                For c As Integer = 0 To Piles.Count - 1
                    If (Piles(c).Element.MyPile.Y >= yMin) And (Piles(c).Element.MyPile.Y <= yMax) Then
                        Piles(c).DrawSide(ct, i, scala, XD, YD, im, dss, cont, ISCAD, conète, OTR, Y, THETA, SHEARWALL)
                    End If
                Next
            Else
                For c As Integer = 0 To Piles.Count - 1
                    Piles(c).DrawSide(ct, i, scala, XD, YD, im, dss, cont, ISCAD, conète, OTR, Y, THETA, SHEARWALL)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the active stage indices up to x. If x runs past the last IsActive entry and
        ''' that last entry is active, every further index up to x counts as active. Example:
        ''' IsActive = {F,T,T} and x = 4 give {1,2,3,4}, while x = 1 gives {1}. x is an Object and
        ''' is compared with integers through late binding.
        ''' </summary>
        Public Function ReturnListOfActiveStages(ByVal x As Object) As List(Of Integer)
            Dim pp As New List(Of Integer)
            Dim pz As Integer = IsActive.GetUpperBound(0)
            For c As Integer = 0 To pz
                If c <= x Then
                    If IsActive(c) Then
                        pp.Add(c)
                    End If
                End If
            Next
            ' Stages beyond the array inherit the state of the last stored stage, so an inactive
            ' last stage adds nothing here.
            If x > pz Then
                If IsActive(pz) Then
                    For c As Integer = pz + 1 To CInt(x)
                        pp.Add(c)
                    Next
                End If
            End If
            Return pp
        End Function

        ''' <summary>
        ''' Returns True in two cases. The first is when any corner of the cap plan lies in the
        ''' strip defined by two points offset from the head by xcol and -ycol at THETAHead. The
        ''' second is when a long line through the head along THETAHead crosses the cap outline.
        ''' </summary>
        Public Function IsWithinZone(ByRef xhead As Double, ByRef yhead As Double, ByRef THETAHead As Double, ByRef xcol As Double, ByRef ycol As Double) As Boolean
            '' here we check if a column is within the pilecap area
            Dim xin(), yin() As Double
            Dim dy As SlabReinforcement.SlabPoint = GeometryHelpers.OffSetNode(xhead, yhead, 0, xcol, THETAHead + 99999, 0)
            Dim sr As SlabReinforcement.SlabPoint = GeometryHelpers.OffSetNode(xhead, yhead, 0, -ycol, THETAHead + 99999, 0)
            Dim x As List(Of SlabReinforcement.SlabPoint) = ReturnPlanNodeList(0)
            ' The strip test takes the head direction in radians, while OffSetNode is given
            ' degrees.
            Dim theta As Double = GeometryHelpers.ToRadians(THETAHead)
            For c As Integer = 0 To x.Count - 1
                If GeometryHelpers.PointIsWithinStrip(dy, sr, theta, x(c)) Then
                    Return True
                End If
            Next
            x.Add(x(0))
            Dim i(), O() As Double
            ReDim i(1)
            ReDim O(1)
            ' The line runs RES3.NULL_SINGLE each way from the head, along cos and sin of
            ' THETAHead converted to radians.
            i(0) = xhead - RES3.NULL_SINGLE * Math.Cos(GeometryHelpers.ToRadians(THETAHead))
            i(1) = xhead + RES3.NULL_SINGLE * Math.Cos(GeometryHelpers.ToRadians(THETAHead))
            O(0) = yhead - RES3.NULL_SINGLE * Math.Sin(GeometryHelpers.ToRadians(THETAHead))
            O(1) = yhead + RES3.NULL_SINGLE * Math.Sin(GeometryHelpers.ToRadians(THETAHead))
            Dim E As List(Of DeepExLink.Vertex) = ReturnPlanVertexList(0)
            ' Repeats the first vertex at the end so the edge back to the start is also tested for
            ' a crossing.
            E.Add(E(0).Clone)
            If Not GeometryHelpers.Path_Segment_Intersect_List(E, i(0), O(0), i(1), O(1), xin, yin) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Builds the four rectangle corners around the centre at BaseElevation in the order
        ''' (+x,-y), (+x,+y), (-x,+y), (-x,-y), then rotates them about the centre by THETA.
        ''' Example: centre (0,0), widths 4 by 2 and THETA 0 give (2,-1), (2,1), (-2,1), (-2,-1).
        ''' </summary>
        Public Function ReturnPlanNodeList(ByRef nooo As Integer) As List(Of SlabReinforcement.SlabPoint)
            Dim xp As New List(Of SlabReinforcement.SlabPoint)
            xp.Add(New SlabReinforcement.SlabPoint() With {.X = CenterX + BaseWidthX / 2, .Y = CenterY - BaseWidthY / 2, .Z = BaseElevation})
            xp.Add(New SlabReinforcement.SlabPoint() With {.X = CenterX + BaseWidthX / 2, .Y = CenterY + BaseWidthY / 2, .Z = BaseElevation})
            xp.Add(New SlabReinforcement.SlabPoint() With {.X = CenterX - BaseWidthX / 2, .Y = CenterY + BaseWidthY / 2, .Z = BaseElevation})
            xp.Add(New SlabReinforcement.SlabPoint() With {.X = CenterX - BaseWidthX / 2, .Y = CenterY - BaseWidthY / 2, .Z = BaseElevation})
            GeometryHelpers.Rotate_CoordinatesMult(xp, Me.CenterX, Me.CenterY, GeometryHelpers.ToRadians(THETA))
            Return xp
        End Function

        ''' <summary>
        ''' Converts the corner points into Vertex objects with z set to BaseElevation, which
        ''' IsWithinZone needs for its outline-crossing test.
        ''' </summary>
        Public Function ReturnPlanVertexList(ByRef nooo As Integer) As List(Of DeepExLink.Vertex)
            Dim xp As New List(Of SlabReinforcement.SlabPoint)
            xp = ReturnPlanNodeList(nooo)
            GeometryHelpers.Rotate_CoordinatesMult(xp, Me.CenterX, Me.CenterY, GeometryHelpers.ToRadians(THETA))

            Dim temp As New List(Of DeepExLink.Vertex)
            For c As Integer = 0 To xp.Count - 1
                temp.Add(New DeepExLink.Vertex() With {.x = xp(c).X, .y = xp(c).Y, .z = BaseElevation})
            Next
            Return temp

        End Function

        ''' <summary>
        ''' Each shape has its own formula. A rectangle gives width times depth. A circle uses
        ''' BaseWidthX as its diameter, so 2 gives about 3.1416. A user perimeter uses its polygon
        ''' area, and DesignCase2 uses half the rectangle. Other shapes, and a missing perimeter,
        ''' leave the default of 0.
        ''' </summary>
        Public Function Area() As Double



            Select Case Shape
                Case Footing.ModeZero
                    Area = BaseWidthX * BaseWidthY
                Case Footing.ModeOne
                    Area = Math.PI * (BaseWidthX ^ 2) / 4
                Case Footing.DesignCase5
                    If Not UserPerimeter Is Nothing Then
                        Area = GeometryHelpers.Region_Area(UserPerimeter.Points, True)

                    End If

                Case Footing.DesignCase2
                    Area = BaseWidthX * BaseWidthY / 2
                Case Else

            End Select

        End Function

        ''' <summary>
        ''' Returns the index of the first active stage, or -1 when none is active.
        ''' </summary>
        Public Function GetFirstActiveStage() As Integer

            Dim pz As Integer = IsActive.GetUpperBound(0)
            For c As Integer = 0 To pz
                If IsActive(c) Then
                    Return c
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Passes the footing centre as the point to transform and (xp, yp) with angrd as the
        ''' reference, using the flag False where AddPile uses True. Only x and y of the returned
        ''' vertex are filled in.
        ''' </summary>
        Public Function GetTransformedCoordinates(ByRef xp As Double, ByRef yp As Double, ByRef angrd As Double) As DeepExLink.Vertex
            Dim bp(0) As Double
            Dim ep(0) As Double
            bp(0) = CenterX
            ep(0) = CenterY
            GeometryHelpers.TransformCoordinatesXref(bp, ep, xp, yp, angrd, False)
            Dim rp As New DeepExLink.Vertex
            rp.x = bp(0)
            rp.y = ep(0)
            Return rp
        End Function


        ''' <summary>
        ''' Clears the pile list and lays out an ilines by ictrs grid centred on the local origin,
        ''' starting at the positive corner and stepping down. Example: 3 lines at 2 apart give X =
        ''' 2, 0, -2, and 2 columns at 3 apart give Y = 1.5, -1.5. Only local coordinates are set,
        ''' and ResetPileXYZ derives the global ones from them.
        ''' </summary>
        Public Sub GenerateRectPileCap(ByRef ilines As Integer, ByRef ictrs As Integer, ByRef xdistance As Double, ByRef ydistance As Double, ByRef THETA As Double, ByRef tp As MOD_Helical.Helical_Pile)
            Me.Piles.Clear()

            Dim ecc_xcenter As Double = xdistance * (ilines - 1) / 2
            Dim ecc_ycenter As Double = ydistance * (ictrs - 1) / 2
            Dim pileX, pileY As Double
            pileX = ecc_xcenter
            pileY = ecc_ycenter

            For c As Integer = 1 To ilines
                pileX = ecc_xcenter - (c - 1) * xdistance
                For ct As Integer = 1 To ictrs
                    pileY = ecc_ycenter - (ct - 1) * ydistance
                    Dim oen As New FootingPile
                    oen.localX = pileX
                    oen.localY = pileY
                    ' Every grid pile starts as a copy of the template tp.
                    tp.Copy(oen.Element.MyPile)
                    oen.Element.MyPile.Name = "Row " & c & " - Col " & ct

                    Me.Piles.Add(oen)

                Next

            Next

        End Sub

        ''' <summary>
        ''' Numbering continues from counter: counter = 4 and three points give Node5, Node6 and
        ''' Node7. Because counter is ByRef it ends at 7, so the next call continues the sequence.
        ''' The points are stored as local coordinates.
        ''' </summary>
        Public Sub AddListOfPilesAtPositions(ByRef lop As List(Of SlabReinforcement.SlabPoint), ByRef tp As MOD_Helical.Helical_Pile, ByRef counter As Integer)
            Dim c As Integer = counter
            For Each h As SlabReinforcement.SlabPoint In lop
                Dim oen As New FootingPile
                c += 1
                oen.localX = h.X
                oen.localY = h.Y
                tp.Copy(oen.Element.MyPile)
                oen.Element.MyPile.Name = "Node" & c

                Me.Piles.Add(oen)
                counter += 1
            Next
        End Sub


        ''' <summary>
        ''' Places one pile per angle on a circle of the given radius around (xcenter, ycenter). The
        ''' angles are in radians because they go straight into Math.Cos and Math.Sin. Example:
        ''' radius 2 at angle 0 gives (xcenter+2, ycenter). A Nothing array adds nothing, and
        ''' counter advances as in AddListOfPilesAtPositions.
        ''' </summary>
        Public Sub AddListOfPilesAtAngularIntervals(ByRef xcenter As Double, ByRef ycenter As Double, ByRef pilepositionsonradialintervals As Double(), ByRef radius As Double, ByRef tp As MOD_Helical.Helical_Pile, ByRef counter As Integer)
            If pilepositionsonradialintervals Is Nothing Then Exit Sub
            Dim c As Integer = counter

            For p As Integer = 0 To pilepositionsonradialintervals.Count - 1

                Dim oen As New FootingPile
                c += 1

                oen.localX = xcenter + radius * Math.Cos(pilepositionsonradialintervals(p))
                oen.localY = ycenter + radius * Math.Sin(pilepositionsonradialintervals(p))
                tp.Copy(oen.Element.MyPile)
                oen.Element.MyPile.Name = "Pile " & c

                Me.Piles.Add(oen)
                counter += 1
            Next

        End Sub

        ''' <summary>
        ''' Numbering comes from the current count, so two existing springs make the new one "Spring
        ''' 3".
        ''' </summary>
        Public Sub AddSlabSpring()
            Dim a As New HelixPile.slabSpring
            Dim idd As Integer = RestrainSlabSprings.Count
            a.name = "Spring " & idd + 1
            Me.RestrainSlabSprings.Add(a)
        End Sub

        ''' <summary>
        ''' Uses the same count-based naming as AddSlabSpring: two groups make "LoadGroup 3".
        ''' </summary>
        Public Sub AddLoadGroup()
            Dim a As New Loads.LoadGroup
            Dim idd As Integer = MyLoads.Count
            a.Name = "LoadGroup " & idd + 1
            Me.MyLoads.Add(a)
        End Sub

        ''' <summary>
        ''' When LoadType is FirstPhase, the stored ShearX value for stage th is used. When LoadType
        ''' is 1, the sum is taken over every basic load in every group and then over linear loads
        ''' with ForceType 2. Any other load type gives 0 before the optional side-wall term.
        ''' </summary>
        Public Function GetLoadX(ByRef th As Integer, Optional adsidewal As Boolean = False) As Double
            If Me.LoadType = FootingModule.Footing.FirstPhase Then
                GetLoadX = ShearX(th)
            ElseIf Me.LoadType = 1 Then
                For Each k As Loads.LoadGroup In Me.MyLoads
                    For Each p As Loads.BasicLoad In k.MyLoads
                        ' The activity index is clamped to the load's last stored stage: th = 5
                        ' with three VAL entries checks IsActive(2).
                        Dim ito As Integer = Math.Min(th, p.VAL.Count - 1)
                        If p.IsActive(ito) Then
                            GetLoadX += p.FX(th)
                        End If
                    Next
                Next
                For Each p As LinearLoadModule.LinearLoad In Me.MyLinearLoads
                    If p.ForceType = 2 Then
                        GetLoadX += p.GetTotalLoad(th)
                    End If
                Next
            End If

            ' The side-wall X component is added on top of whichever branch ran.
            If adsidewal Then
                GetLoadX += SoilSpringSetup.MseCalculator.GetTotalSideWallLoad(Me, th).X
            End If
        End Function

        ''' <summary>
        ''' Mirrors GetLoadX. It sums FY at stage th for every basic load and adds linear loads with
        ''' ForceType 1, then the side-wall Y component if requested.
        ''' </summary>
        Public Function GetLoadY(ByRef th As Integer, Optional adsidewal As Boolean = False) As Double
            If Me.LoadType = FootingModule.Footing.FirstPhase Then
                GetLoadY = ShearY(th)
            ElseIf Me.LoadType = 1 Then
                For Each k As Loads.LoadGroup In Me.MyLoads
                    For Each p As Loads.BasicLoad In k.MyLoads
                        GetLoadY += p.FY(th)
                    Next
                Next
                For Each p As LinearLoadModule.LinearLoad In Me.MyLinearLoads
                    If p.ForceType = 1 Then
                        GetLoadY += p.GetTotalLoad(th)
                    End If
                Next
            End If
            If adsidewal Then
                GetLoadY += SoilSpringSetup.MseCalculator.GetTotalSideWallLoad(Me, th).Y
            End If

        End Function

        ''' <summary>
        ''' Besides basic and linear loads (ForceType 0), area loads add pressure times their area
        ''' on this footing, so a pressure of 10 on an area of 4 adds 40. FZ is read at th clamped
        ''' to each load's last stored stage.
        ''' </summary>
        Public Function GetLoadAxial(ByRef th As Integer, Optional adsidewal As Boolean = False) As Double
            If Me.LoadType = FootingModule.Footing.FirstPhase Then
                GetLoadAxial = Pressures(th)
            ElseIf Me.LoadType = 1 Then
                For Each k As Loads.LoadGroup In Me.MyLoads
                    For Each p As Loads.BasicLoad In k.MyLoads
                        Dim ito As Integer = Math.Min(th, p.VAL.Count - 1)
                        GetLoadAxial += p.FZ(ito)
                    Next
                Next
                For Each p As LinearLoadModule.LinearLoad In Me.MyLinearLoads
                    If p.ForceType = 0 Then
                        GetLoadAxial += p.GetTotalLoad(th)
                    End If
                Next
                For Each KM As AreaLoads.AreaLoad In MyAreaLoads
                    GetLoadAxial = GetLoadAxial + KM.GetPressure(th) * KM.GetArea(Me)
                Next
            End If
        End Function

    End Class


End Module
