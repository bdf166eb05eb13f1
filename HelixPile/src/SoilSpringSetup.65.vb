Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' Sums the load one surcharge puts on Point at stage ix by cutting its span into CCDivision
    ''' pieces and adding DZ_StripLoad for each piece. Surcharges placed on a wall give 0. Surface
    ''' surcharges follow the ground line from Y_Surface. Other surcharges follow their own straight
    ''' line and are checked against the ground. Vertical ones (equal end x) are stepped along z.
    ''' Any exception makes the whole result 0.
    ''' </summary>
    Public Function SZ_StripLoad(ByRef sur As SurchargeCalculations.Surcharge, ByVal ix As Integer, ByVal Point As GraphDrawing2.DataPoint, ByVal w As Double, ByVal cc As Boolean, ByRef PWPC As StageListHelpers.StageSettings, ByRef strata As WallAnalysis.RetainingWall, ByRef Selection As CountryLookup.ProjectModel) As Double
        Dim ToiPoint1 As GraphDrawing2.DataPoint
        Dim ToiPoint2 As GraphDrawing2.DataPoint
        Dim LoadPoint1 As GraphDrawing2.DataPoint
        Dim LoadPoint2 As GraphDrawing2.DataPoint
        Dim x1 As Double
        Dim z1 As Double
        Dim QxInclination As Double
        Dim QzInclination As Double
        Dim DeltaX As Double
        Dim DeltaZ As Double
        Dim SZSurfaceSlope As Double
        ' Number of sub-segments per surcharge; e.g. a 5 m span gives pieces of 5 / 100 = 0.05 m.
        Dim CCDivision As Integer = 100
        Dim w_i As Double
        Dim YCSurToi As Double
        Dim qe As Double = 0

        ' Span of the surcharge between its two endpoints at stage ix; the x and z steps and the
        ' inclinations below are all taken from these two values.
        DeltaX = sur.GetX(1) - sur.GetX(0)
        DeltaZ = sur.GetZ(1, ix) - sur.GetZ(0, ix)

        Try
            If Not sur.IsOnWall Then
                If sur.IsSurface = True Then
                    w_i = DeltaX / CCDivision
                    ToiPoint1.X = sur.GetX(0)
                    ToiPoint1.Y = sur.GetZ(0, ix)
                    LoadPoint1.X = sur.GetStageX(0, ix)
                    LoadPoint1.Y = sur.GetStageZ(0, ix)

                    ' A zero x span would give a zero step width for the loop below, so a surface
                    ' surcharge with no width adds nothing.
                    If DeltaX = 0 Then
                        Return 0
                    End If

                    ' Change of the horizontal intensity per unit x; e.g. stage X values 10 and 20
                    ' over DeltaX = 5 give 2 per unit.
                    Try
                        QxInclination = (sur.GetStageX(1, ix) - sur.GetStageX(0, ix)) / DeltaX
                    Catch ex As Exception
                        QxInclination = 0
                    End Try

                    Try
                        QzInclination = (sur.GetStageZ(1, ix) - sur.GetStageZ(0, ix)) / DeltaX
                    Catch ex As Exception
                        QzInclination = 0
                    End Try

                    ' When Point lies exactly on the ground surface inside the loaded span, the
                    ' interpolated vertical intensity is returned directly; e.g. start 10,
                    ' QzInclination 2, Point 1.5 past the start gives 13. The ground comparison is
                    ' an exact Double equality.
                    If Point.Y = SurfaceCalculations.Y_Surface(ix, Point.X, PWPC, strata, Selection, False) And Point.X >= ToiPoint1.X And Point.X <= sur.GetX(1) Then
                        Return (QzInclination * (Point.X - ToiPoint1.X)) + sur.GetStageZ(0, ix)
                    End If

                    ' Each pass covers the piece from x1 - w_i to x1 on the ground line.
                    ' LoadPoint1 carries the previous piece's end intensity, so the load stays
                    ' continuous from piece to piece.
                    For x1 = sur.GetX(0) + w_i To sur.GetX(1) Step w_i
                        ToiPoint1.X = x1 - w_i
                        ToiPoint1.Y = SurfaceCalculations.Y_Surface(ix, x1 - w_i, PWPC, strata, Selection, False)
                        ToiPoint2.X = x1
                        ToiPoint2.Y = SurfaceCalculations.Y_Surface(ix, x1, PWPC, strata, Selection, False)
                        ' The X and Y of the load points hold horizontal and vertical intensities,
                        ' not coordinates, interpolated linearly from the surcharge's start
                        ' values.
                        LoadPoint2.X = sur.GetStageX(0, ix) + (QxInclination * (x1 - sur.GetX(0)))
                        LoadPoint2.Y = sur.GetStageZ(0, ix) + (QzInclination * (x1 - sur.GetX(0)))
                        qe = qe + DZ_StripLoad(LoadPoint1, LoadPoint2, ToiPoint1, ToiPoint2, Point, w, cc)
                        LoadPoint1 = LoadPoint2
                    Next
                Else
                    ' A non-surface surcharge with an x span runs along its own straight line from
                    ' z at end 0 to z at end 1, not along the ground.
                    If sur.GetX(0) <> sur.GetX(1) Then
                        w_i = DeltaX / CCDivision
                        ToiPoint1.X = sur.GetX(0)
                        ToiPoint1.Y = sur.GetZ(0, ix)
                        LoadPoint1.X = sur.GetStageX(0, ix)
                        LoadPoint1.Y = sur.GetStageZ(0, ix)

                        Try
                            SZSurfaceSlope = (sur.GetZ(1, ix) - sur.GetZ(0, ix)) / DeltaX
                        Catch ex As Exception
                            SZSurfaceSlope = 0
                        End Try

                        Try
                            QxInclination = (sur.GetStageX(1, ix) - sur.GetStageX(0, ix)) / DeltaX
                        Catch ex As Exception
                            QxInclination = 0
                        End Try

                        Try
                            QzInclination = (sur.GetStageZ(1, ix) - sur.GetStageZ(0, ix)) / DeltaX
                        Catch ex As Exception
                            QzInclination = 0
                        End Try

                        ' When Point lies on the surcharge line itself within its span, the
                        ' interpolated vertical intensity is returned without integrating.
                        If Point.X >= ToiPoint1.X And Point.X <= sur.GetX(1) AndAlso Point.Y = ToiPoint1.Y + (DeltaZ / DeltaX * (Point.X - ToiPoint1.X)) Then
                            Return (QzInclination * (Point.X - ToiPoint1.X)) + sur.GetStageZ(0, ix)
                        End If

                        For x1 = sur.GetX(0) + w_i To sur.GetX(1) Step w_i
                            ToiPoint2.X = x1
                            YCSurToi = SurfaceCalculations.Y_Surface(ix, x1, PWPC, strata, Selection, False)
                            ' Piece ends lie on the surcharge line; YCSurToi is the ground level
                            ' at the same x, used to decide how that piece is loaded.
                            ToiPoint2.Y = sur.GetZ(0, ix) + (SZSurfaceSlope * (x1 - sur.GetX(0)))
                            ' A line point with a larger Y than the ground gets zero load. A point
                            ' on the ground clears cc, and a point below it sets cc. These are
                            ' local changes, since cc is passed ByVal, and they carry into later
                            ' pieces. A zeroed LoadPoint2 becomes the next LoadPoint1, so the
                            ' piece that enters the ground starts from zero intensity.
                            If ToiPoint2.Y > YCSurToi Then
                                LoadPoint2.X = 0
                                LoadPoint2.Y = 0
                            ElseIf ToiPoint2.Y = YCSurToi Then
                                LoadPoint2.X = sur.GetStageX(0, ix) + (QxInclination * (x1 - sur.GetX(0)))
                                LoadPoint2.Y = sur.GetStageZ(0, ix) + (QzInclination * (x1 - sur.GetX(0)))

                                cc = False
                            Else
                                LoadPoint2.X = sur.GetStageX(0, ix) + (QxInclination * (x1 - sur.GetX(0)))
                                LoadPoint2.Y = sur.GetStageZ(0, ix) + (QzInclination * (x1 - sur.GetX(0)))

                                cc = True
                            End If
                            qe = qe + DZ_StripLoad(LoadPoint1, LoadPoint2, ToiPoint1, ToiPoint2, Point, w, cc)
                            ToiPoint1 = ToiPoint2
                            LoadPoint1 = LoadPoint2
                        Next
                    Else
                        ' A vertical surcharge (equal end x) is stepped in z instead. The
                        ' intensities change per unit of depth, and a negative DeltaZ makes the
                        ' loop count downward.
                        w_i = DeltaZ / CCDivision
                        ToiPoint1.X = sur.GetX(0)
                        ToiPoint1.Y = sur.GetZ(0, ix)
                        LoadPoint1.X = sur.GetStageX(0, ix)
                        LoadPoint1.Y = sur.GetStageZ(0, ix)

                        Try
                            QxInclination = (sur.GetStageX(1, ix) - sur.GetStageX(0, ix)) / DeltaZ
                        Catch ex As Exception
                            QxInclination = 0
                        End Try

                        Try
                            QzInclination = (sur.GetStageZ(1, ix) - sur.GetStageZ(0, ix)) / DeltaZ
                        Catch ex As Exception
                            QzInclination = 0
                        End Try

                        For z1 = sur.GetZ(0, ix) + w_i To sur.GetZ(1, ix) Step w_i
                            ToiPoint2.X = ToiPoint1.X
                            ToiPoint2.Y = z1
                            YCSurToi = SurfaceCalculations.Y_Surface(ix, ToiPoint2.X, PWPC, strata, Selection, False)
                            ' A piece is added only when the ground at this x is not below
                            ' ToiPoint2.Y. Skipped pieces still advance ToiPoint1 and LoadPoint1
                            ' below, so the next piece starts from the skipped piece's end.
                            If Not (YCSurToi < ToiPoint2.Y) Then
                                LoadPoint2.X = sur.GetStageX(0, ix) + (QxInclination * (z1 - sur.GetZ(0, ix)))
                                LoadPoint2.Y = sur.GetStageZ(0, ix) + (QzInclination * (z1 - sur.GetZ(0, ix)))
                                qe = qe + DZ_StripLoad(LoadPoint1, LoadPoint2, ToiPoint1, ToiPoint2, Point, w, cc)
                            End If
                            ToiPoint1 = ToiPoint2
                            LoadPoint1 = LoadPoint2
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            ' An error anywhere discards the partial sum rather than returning what was added so
            ' far.
            qe = 0
        End Try

        Return qe
    End Function


    ''' <summary>
    ''' Reduces one piece with linearly varying intensities to a resultant force (xk, yk) and an
    ''' application point. It then passes the resultant and its horizontal and vertical distances to
    ''' Point on to SZ_LineLoad. An exception returns 0.
    ''' </summary>
    Public Function DZ_StripLoad(ByVal LoadPoint1 As GraphDrawing2.DataPoint, ByVal LoadPoint2 As GraphDrawing2.DataPoint, ByVal ToiPoint1 As GraphDrawing2.DataPoint, ByVal ToiPoint2 As GraphDrawing2.DataPoint, ByVal Point As GraphDrawing2.DataPoint, ByVal w As Double, Optional ByVal cc As Boolean = False) As Double
        DZ_StripLoad = 0

        Try

            'A szakasz átlagos koordinátái
            Dim vx As Double = ToiPoint2.X - ToiPoint1.X
            Dim vy As Double = ToiPoint2.Y - ToiPoint1.Y
            ' Piece length; e.g. vx = 3, vy = 4 gives L = 5.
            Dim L As Double = (vx ^ 2 + vy ^ 2) ^ 0.5

            Dim xk As Double
            Dim yk As Double

            Dim xFromPtoNode As Double
            Dim yFromPtoNode As Double

            ' Resultant as mean intensity times length; e.g. intensities 2 and 4 over L = 5 give
            ' xk = 15.
            xk = (LoadPoint1.X + LoadPoint2.X) * L / 2
            yk = (LoadPoint1.Y + LoadPoint2.Y) * L / 2

            ' With no resultant there is no intensity to weight by, so the piece midpoint is used.
            If xk = 0 Then
                xFromPtoNode = (ToiPoint1.X + ToiPoint2.X) / 2
            Else
                ' The application point is offset from the piece start by the intensities weighted
                ' over the resultant. With q1 = 2, q2 = 4, vx = 3 and xk = 15, the offsets are
                ' 2/15·3/2 = 0.2 and 2/15·3/6 ≈ 0.067, giving start + 0.267.
                xFromPtoNode = ToiPoint1.X + ((LoadPoint1.X / xk) * vx / 2) + (((LoadPoint2.X - LoadPoint1.X) / xk) * vx / 6)
            End If

            If yk = 0 Then
                yFromPtoNode = (ToiPoint1.Y + ToiPoint2.Y) / 2
            Else
                yFromPtoNode = ToiPoint1.Y + ((LoadPoint1.Y / yk) * vy / 2) + (((LoadPoint2.Y - LoadPoint1.Y) / yk) * vy / 6)
            End If

            ' Absolute values drop which side of the point the piece lies on; SZ_LineLoad receives
            ' only the magnitudes.
            Dim VerticalDistance As Double = Math.Abs(yFromPtoNode - Point.Y)
            Dim HorizontalDistance As Double = Math.Abs(Point.X - xFromPtoNode)

            'Csak normál teher számítása

            DZ_StripLoad = SZ_LineLoad(xk, yk, w, VerticalDistance, HorizontalDistance, cc)


        Catch ex As Exception
            DZ_StripLoad = 0
        End Try

    End Function


    ''' <summary>
    ''' For surcharges placed on wall WallIndex and active in stage ix, this gets a load factor,
    ''' optionally writes the input and factored values to Formula, and logs them. It then adds the
    ''' factored, depth-interpolated intensity to SurchargeK and SurchargeL of the wall nodes
    ''' between the surcharge's end elevations. myStr collects the text that the factor routine
    ''' returns in NumString.
    ''' </summary>
    Public Sub Calculate_WallSurcharges(ByVal ix As Integer, ByRef bearing As WallAnalysis.WallSolver, ByRef PWPC As StageListHelpers.StageSettings, ByVal WallIndex As Integer, ByRef sw As SummaryTableBuilder.DesignSection, ByRef DES_obj As SoilCodeDefaults.SoilCodeSet, ByRef Stripnumber As Integer, ByRef myStr As String, ByRef OutStrpNumber As Integer, ByRef IsOutputString As Boolean, ByRef SeepageQlimArContour As Double, ByRef IsCalc As Boolean, ByRef Formula As FormulaFormatting.FractionBuilder, ByRef msgprint As FileUtilities.LogFile)
        If sw.Surcharges.Count = 0 Then Exit Sub
        Dim swapNode As Integer
        ' Double.MaxValue means that no factor was computed. It is reset for each surcharge, and
        ' the factored output below is written only when it was replaced.
        Dim loadFactor As Double = Double.MaxValue

        Dim NumString As String = ""

        Dim SurNumString As String = ""

        Dim firstNode As Integer
        Dim lastNode As Integer
        Dim dari As Integer
        Dim mok As Integer


        For jk = 0 To sw.Surcharges.Count - 1

            loadFactor = Double.MaxValue


            ' Plain And evaluates IsActive even for surcharges that are not on a wall.
            If sw.Surcharges(jk).IsOnWall = True And sw.Surcharges(jk).IsActive(ix) Then

                '1. Lépés, hogy melyik sorszámú falra van ráültetve
                If sw.Surcharges(jk).WallIndex = WallIndex Then
                    'Ha IsCalc=True, akkor itt írjuk ki a properteket, és a terhet is számítjuk, ellenben csak számítjuk
                    If IsCalc = True Then
                        Formula.Add_SimpleText("__________________________________________________________")
                        Formula.Add_SimpleText("Terhek falra merőleges felszíni terhek vizsgálata: " & jk & ", Terhelés neve:" & sw.Surcharges(jk).Name & ", a számítási falhoz rendelt fal neve:" & sw.Walls(WallIndex).MyWall.Name)
                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal bal végpontjának x koordinátája:   ", "x1", CStr(Math.Round(sw.Surcharges(jk).GetX(0), 3)), sw.ProjectInfo.LengthUnit)
                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal jobb végpontjának x koordinátája:   ", "x2", CStr(Math.Round(sw.Surcharges(jk).GetX(1), 3)), sw.ProjectInfo.LengthUnit)

                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal bal végpontjának z koordinátája:   ", "z1", CStr(Math.Round(sw.Surcharges(jk).GetZ(0, ix), 3)), sw.ProjectInfo.LengthUnit)
                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal jobb végpontjának z koordinátája:   ", "z2", CStr(Math.Round(sw.Surcharges(jk).GetZ(1, ix), 3)), sw.ProjectInfo.LengthUnit)

                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal bal végpontjának bal oldali feszültsége:  ", "q1", CStr(Math.Round(sw.Surcharges(jk).GetStageX(0, ix), 3)), sw.ProjectInfo.AreaUnit & "")
                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal jobb végpontjának bal oldali feszültsége:  ", "q2", CStr(Math.Round(sw.Surcharges(jk).GetStageX(1, ix), 3)), sw.ProjectInfo.LengthUnit & "")


                    End If

                    NumString = ""
                    ' NumString is reset first because the factor routine fills it ByRef, and it
                    ' is then appended to myStr.
                    loadFactor = FootingLoadFactors.LoadFactor_StripSurcharge(ix, sw.Surcharges(jk), jk, sw, PWPC, DES_obj, Stripnumber, NumString, OutStrpNumber, IsOutputString, SeepageQlimArContour, SurNumString, IsCalc, Formula)

                    myStr = myStr & NumString

                    'Akkor, ha ez a keresett fal, akkor végig kell menni rajta a pasztázás során:

                    'Megkeressük a teher kezdő- és végpontjában, hogy kikerülnek a vizsgált pontok az első sávból

                    'Itt ugyanis azt feltételezzük, hogy csak lineáris teher van, ezért elegendő a teher bal- és jobb végpontjaiban ellőre felsorolni a falpontokat, és azok között csak lineárisan számítunk.
                    firstNode = WallDesign.Find_iAtEL(bearing, sw.Surcharges(jk).GetZ(0, ix))
                    ' Wall node indices at the surcharge's two end elevations; -1 means no node
                    ' was found and is handled below.
                    lastNode = WallDesign.Find_iAtEL(bearing, sw.Surcharges(jk).GetZ(1, ix))
                    If msgprint IsNot Nothing Then msgprint.WriteMSG(SurNumString & NumString)
                    If msgprint IsNot Nothing Then msgprint.WriteMSG(SurNumString & "Terhelés szorzója: " & loadFactor)
                    If Not loadFactor = Double.MaxValue Then
                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal bal végpontjának bal oldali influenciált feszültsége:  ", "q1", CStr(Math.Round(sw.Surcharges(jk).GetStageX(0, ix) * loadFactor, 3)), sw.ProjectInfo.AreaUnit & "")
                        Formula.Add_SimpleEqual("A felszíni teher hatásvonal jobb végpontjának bal oldali influenciált feszültsége:  ", "q2", CStr(Math.Round(sw.Surcharges(jk).GetStageX(1, ix) * loadFactor, 3)), sw.ProjectInfo.LengthUnit & "")
                    End If


                    ' Exit For leaves the whole surcharge loop, so later surcharges on this wall
                    ' are not applied either.
                    If firstNode = -1 Or lastNode = -1 Then Exit For
                    ' dari marks the endpoint with the larger z, where the ramp starts, and mok
                    ' marks the other; e.g. z0 = 2, z1 = 5 gives dari = 1 and mok = 0.
                    If sw.Surcharges(jk).GetZ(0, ix) >= sw.Surcharges(jk).GetZ(1, ix) Then
                        dari = 0
                        mok = 1
                    Else
                        dari = 1
                        mok = 0
                    End If

                    ' Both ends on one node would leave a one-node range and a zero elevation
                    ' difference in I_lin, so the range is widened to the next node.
                    If firstNode = lastNode Then
                        lastNode = firstNode + 1
                    End If


                    ' The node loop runs upward, so the indices are put in ascending order.
                    If firstNode > lastNode Then
                        swapNode = firstNode
                        firstNode = lastNode
                        lastNode = swapNode
                    End If

                    ' Intensity change per unit elevation between the range ends; e.g. mok 30,
                    ' dari 10, elevations 5 and 1 give 20 / 4 = 5. A node at elevation 3 then
                    ' receives 10 + 5·(5 − 3) = 20 before the factor.
                    Dim I_lin As Double = (sw.Surcharges(jk).GetStageX(mok, ix) - sw.Surcharges(jk).GetStageX(dari, ix)) / (bearing.RES.EL(firstNode) - bearing.RES.EL(lastNode))
                    Dim I_point As Integer

                    If msgprint IsNot Nothing Then msgprint.WriteMSG(SurNumString & "Az adott teher fedi a(z) " & firstNode & ", " & lastNode & " indexű pontok bal oldalát, ezért ezen pontokban intenzitás:" & I_lin & " és:")


                    ' Each node in the range gets the same factored value added to both its K and
                    ' its L surcharge.
                    For I_point = firstNode To lastNode
                        'Ebben a for ciklusban még az egész felszíni teher vagy annak egy része benne lehet a gödörben

                        bearing.SurchargeK(I_point, ix) = bearing.SurchargeK(I_point, ix) + (loadFactor * ((sw.Surcharges(jk).GetStageX(dari, ix)) + (I_lin * (bearing.RES.EL(firstNode) - bearing.RES.EL(I_point)))))
                        bearing.SurchargeL(I_point, ix) = bearing.SurchargeL(I_point, ix) + (loadFactor * ((sw.Surcharges(jk).GetStageX(dari, ix)) + (I_lin * (bearing.RES.EL(firstNode) - bearing.RES.EL(I_point)))))

                    Next

                    ' After the loop, the first node's K loses the factored dari intensity and the
                    ' last node's L loses the factored mok intensity, so each range end keeps the
                    ' load on one side only.
                    bearing.SurchargeK(firstNode, ix) = bearing.SurchargeK(firstNode, ix) - (sw.Surcharges(jk).GetStageX(dari, ix) * loadFactor)
                    bearing.SurchargeL(lastNode, ix) = bearing.SurchargeL(lastNode, ix) - (sw.Surcharges(jk).GetStageX(mok, ix) * loadFactor)



                End If

            End If


        Next


    End Sub


    ''' <summary>
    ''' Fills ActiveIndices and WallIndex for each surcharge from the walls found at its two end x
    ''' values. With no walls every surcharge gets wall 0. Otherwise only surcharges not on a wall
    ''' are handled, and those whose end lists differ keep an empty ActiveIndices. Any exception is
    ''' swallowed, leaving later surcharges unchanged.
    ''' </summary>
    Public Sub Surcharge_WallIndexes(ByRef sur As List(Of SurchargeCalculations.Surcharge), ByRef Section As SummaryTableBuilder.DesignSection, Optional CalcOutput As Boolean = False)
        If sur.Count = 0 Then Exit Sub


        '1. Prog. rész: WallIndexek meghatározása

        Dim k As Integer
        Dim SurcchargeOnOneWall As Boolean


        Dim MaxWallNumber As Integer = Section.GetNumberOfWalls

        Try
            Dim UpperBound As Integer = sur.Count - 1

            If MaxWallNumber = 0 Then
                'Ha nincs fal a gödörben
                For k = 0 To UpperBound
                    sur(k).WallIndex = 0
                    sur(k).ActiveIndices = New List(Of Integer)
                    sur(k).ActiveIndices.Add(0)

                Next
            ElseIf MaxWallNumber > 0 Then

                For k = 0 To UpperBound


                    If Not sur(k).IsOnWall Then

                        sur(k).ActiveIndices = New List(Of Integer)


                        Dim MaxWallList_FromShape As List(Of Integer) = Section.ListOfWallsAtX(sur(k).GetX(0), 0)
                        Dim MaxWallList_ToShape As List(Of Integer) = Section.ListOfWallsAtX(sur(k).GetX(1), 0)

                        ' Integers assigned to this Boolean convert implicitly: 1 becomes True and
                        ' 0 becomes False.
                        SurcchargeOnOneWall = 1

                        ' Both end lists must be non-empty, of equal length and equal element by
                        ' element in order; otherwise the surcharge is not tied to one wall set.
                        If MaxWallList_FromShape.Count = MaxWallList_ToShape.Count And MaxWallList_FromShape.Count > 0 Then
                            For n = 0 To MaxWallList_FromShape.Count - 1
                                If Not MaxWallList_FromShape(n) = MaxWallList_ToShape(n) Then SurcchargeOnOneWall = 0


                            Next
                        Else
                            SurcchargeOnOneWall = 0

                        End If

                        If SurcchargeOnOneWall = True Then
                            'Először csináljunk egy fal indexeket tartalmazó listát minden tehernél
                            sur(k).ActiveIndices.AddRange(MaxWallList_FromShape)

                            ' With exactly one wall in the section, a two-entry list gives
                            ' WallIndex -1 and any other list its first entry. With more walls,
                            ' WallIndex is not set here.
                            If Section.GetNumberOfWalls = 1 Then
                                If sur(k).ActiveIndices.Count = 2 Then
                                    sur(k).WallIndex = -1

                                Else


                                    sur(k).WallIndex = sur(k).ActiveIndices(0)

                                End If
                            End If

                        End If
                    End If

                Next

            End If

        Catch

        End Try
    End Sub

End Module
