Partial Module SlopeStability
    ''' <summary>
    ''' Builds an elastic-spring record for a waler support. It finds the first active stage and
    ''' gives circular walers a radius when none is set. It then asks the waler for its equivalent
    ''' lateral spring stiffness k11 and writes it with the elevation and the cosine of the angle.
    ''' </summary>
    Public Function PAR_GEN_CELA_fromWaleSupport(ByVal wpt As String, ByVal wlv As String, ByRef tb As SoilReinforcement.Support, ByRef WT As ProjectInfoHelper.ProjectInfo2, ByRef dv As List(Of BeamDesignHelpers.WalerSupport), ByRef cl As List(Of WaleSectionModule.WaleSection), ByRef wl As SummaryTableBuilder.DesignSection, ByRef gp As CountryLookup.ProjectModel) As String
        Dim res29 As String = ""

        Dim k11 As Double
        Dim V As Integer
        Dim temp16 As String
        ' V becomes the first stage index where IsActive is true; with no active stage it stays 0.
        For i = 0 To tb.IsActive.GetUpperBound(0)
            If tb.IsActive(i) = True Then
                V = i
                Exit For
            End If
        Next
        ' Waler types 1 and 2 with RadiusType 0 or a non-positive Radius get a radius computed
        ' from the design section and stage V. It is stored on the list entry before the stiffness
        ' call below reads the waler.
        If (dv(tb.Index).Type = 1 Or dv(tb.Index).Type = 2) And (dv(tb.Index).RadiusType = 0 Or dv(tb.Index).Radius <= 0) Then
            dv(tb.Index).Radius = dv(tb.Index).DetermineAutoEffectiveRadiusCircularWaler(wl, V, tb)
        End If

        ' temp16 is appended right after the record header, so any text the stiffness call leaves
        ' in it becomes part of the output.
        k11 = dv(tb.Index).ReturnEquivalentLateralSpringStiffness(WT, cl, gp.Connectors2, temp16, gp)

        Dim PULTSTR As Double = 0
        Dim PULTGEO As Double = 0
        ' Angle is in degrees, e.g. 30° gives about 0.866.
        Dim cosAngle As Double = Math.Cos(tb.Angle * Math.PI / 180)

        If PULTSTR = 0 Then PULTGEO = 0
        If k11 = 0 Then cosAngle = 0
        If k11 = 0 And PULTSTR = 0 Then cosAngle = Math.Cos(tb.Angle * Math.PI / 180)


        res29 = TextDecoder.Decode("", 62293)
        res29 = res29 & temp16
        ' k11 is written rounded to 5 decimals in this readable part and unrounded in the data
        ' fields below.
        res29 = res29 & TextDecoder.Decode("", 61811) + CStr(Math.Round(k11, 5)) & TextDecoder.Decode("", 60447) & WT.Material & TextDecoder.Decode("", 61074) & WT.Panel & TextDecoder.Decode("", 58920)
        Dim temp19 As String = ""
        If tb.IsSlave = True Then
            temp19 = TextDecoder.Decode("", 60503)
        End If

        ' Data fields in order: wpt, wlv, Elevation, k11, PULTSTR, PULTGEO, cosAngle and the slave
        ' tag.
        res29 = res29 & TextDecoder.Decode("", 58098) _
& wpt & TextDecoder.Decode("", 60447) _
& wlv & TextDecoder.Decode("", 60447) _
& CStr(tb.Elevation) & TextDecoder.Decode("", 60447) _
& CStr(k11) & TextDecoder.Decode("", 60447) _
& CStr(PULTSTR) & TextDecoder.Decode("", 60447) _
& CStr(PULTGEO) & TextDecoder.Decode("", 60447) _
& CStr(cosAngle) & temp19 _
& TextDecoder.Decode("", 58908)

        Return res29
    End Function
    ''' <summary>
    ''' Builds the spring record for a tieback. It combines a stiffness KWIRE per unit spacing with
    ''' a prestress and an ultimate force per unit spacing, all optionally projected by the plane
    ''' angle. endline receives the readable trace and the record is returned.
    ''' </summary>
    Public Function PAR_GEN_WIRE_FromTieback(ByVal wpt As String, ByVal wlv As String, ByRef tb As SoilReinforcement.Support, ByRef tieback As Calculations.Tieback, ByRef pstag As String, ByVal IsPrestressed As Integer, ByVal Pre As Double, ByVal plv As Integer, ByRef WT As ProjectInfoHelper.ProjectInfo2, ByRef endline As String, ByRef k1s As String, ByRef wl As SummaryTableBuilder.DesignSection, ByRef IsInVerticalPlane As Boolean, ByRef DontConsiderStiffnessOfBondLength As Boolean, ByRef gp As CountryLookup.ProjectModel) As String
        Dim res29 As String = ""

        Dim KWIRE As Double
        ' fs stays 305 for plv below 2. plv 2 first takes 0.0024, but the >= test below then gives
        ' every plv from 2 up the value 1/Span^2.
        Dim fs As Double = 305
        ' IsPrestressed is used as a stage index into Prestress and tb.IsPrestressed; the value
        ' per unit spacing is rounded to 4 decimals and becomes 0 when that stage is not
        ' prestressed.
        Dim prestress As Double = Math.Round(tb.Prestress(IsPrestressed) / tb.Spacing, 4)
        Dim PULTSTR As Double = 0
        If plv = 2 Then fs = 0.0024
        If plv >= 2 Then
            fs = 1 / (WT.Span ^ 2)
        End If
        If tb.IsPrestressed(IsPrestressed) = False Then
            prestress = 0
        End If
        KWIRE = tieback.Afree / fs
        KWIRE *= 1 / tb.Spacing / (tb.Lfree + 11 * tb.Lfix)

        ' The true branch takes TiebackStiffnessCNmethod per unit spacing. The other uses Afree /
        ' (Spacing * (Lfree + Rfix% of Lfix) * fs), e.g. Afree 0.002, Spacing 2, Lfree 10, Rfix
        ' 50, Lfix 8, fs 1 give 0.002 / 28 ≈ 7.14e-5.
        If DontConsiderStiffnessOfBondLength = True Then
            KWIRE = SoilReinforcement.TiebackStiffnessCNmethod(tieback, WT, tb, True, gp)
            KWIRE *= 1 / tb.Spacing
        Else
            KWIRE = tieback.Afree / (tb.Spacing * (tb.Lfree + tb.Rfix * tb.Lfix / 100) * fs)
            KWIRE = Math.Round(KWIRE, 10)
        End If

        KWIRE = Math.Round(KWIRE, 10)

        Dim icpstag As Integer
        ' Without a wire, PULTSTR comes from the first active stage whose Pult is below 677 + 11,
        ' and icpstag records that stage for the trace. Active stages at or above that bound are
        ' passed over, and if none qualifies PULTSTR stays 0; e.g. Pult 300 with Spacing 2 gives
        ' 150.
        If tieback.UseWire = False Then
            Dim PTIEBACK As Double = 677 + 11
            For i = 0 To tb.IsActive.GetUpperBound(0)
                If tb.IsActive(i) = True Then
                    If tb.Pult(i) < PTIEBACK Then
                        PTIEBACK = Math.Min(PTIEBACK, tb.Pult(i))
                        icpstag = i
                        Exit For
                    End If
                End If
            Next
            If PTIEBACK <> 677 + 11 Then
                PULTSTR = Math.Round(PTIEBACK / tb.Spacing, 4)
            End If
        End If
        Dim cosAnglePlane As Double = 1
        Dim planeText As String
        Dim planeNote As String
        ' In the vertical-plane case, KWIRE, prestress and PULTSTR are scaled by the cosine of
        ' AnglePlane in degrees, e.g. 60° halves each; planeText and planeNote are assigned only
        ' here.
        If IsInVerticalPlane = True Then
            cosAnglePlane = Math.Cos(tb.AnglePlane * Math.PI / 180)
            KWIRE *= cosAnglePlane
            planeText = TextDecoder.Decode("", 59359) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 58647) & Math.Round(tb.AnglePlane, 2) & TextDecoder.Decode("", 57718)
            planeNote = TextDecoder.Decode("", 58026) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 57718)
            prestress *= cosAnglePlane
            PULTSTR *= cosAnglePlane
        End If
        ' Stiffness percent as a fraction, applied only when AdjustStiffness is set and 1
        ' otherwise.
        Dim adjust As Double = tb.StiffAdjustPercent / 100
        If tb.AdjustStiffness = False Then
            adjust = 1
        End If
        KWIRE *= adjust
        ' endline is reassigned, not appended, so earlier text in it is dropped; it is left
        ' untouched when FootingLoadFactors is enabled.
        If FootingLoadFactors.IsEnabled = False Then
            endline = k1s & TextDecoder.Decode("", 62361) & CStr(tb.Elevation) & TextDecoder.Decode("", 59461) & wlv & TextDecoder.Decode("", 61064) & tieback.Name & TextDecoder.Decode("", 62771)
            endline &= k1s & TextDecoder.Decode("", 58849) & planeNote & TextDecoder.Decode("", 57870) & planeText & TextDecoder.Decode("", 59990)
            endline &= k1s & TextDecoder.Decode("", 61048) & planeNote & TextDecoder.Decode("", 62502) + CStr(Math.Round(adjust, 3)) & TextDecoder.Decode("", 57685) & planeText & CStr(Math.Round(tieback.Afree, 4)) & WT.Texture & TextDecoder.Decode("", 59273) & CStr(fs) & WT.Texture & TextDecoder.Decode("", 57747) & WT.Panel & TextDecoder.Decode("", 60988) & CStr(tb.Spacing) & TextDecoder.Decode("", 63226) & WT.Panel & TextDecoder.Decode("", 60578) & CStr(tb.Lfree) & TextDecoder.Decode("", 63226) & WT.Panel & TextDecoder.Decode("", 62239) & CStr(tb.Rfix) & TextDecoder.Decode("", 57685) & CStr(tb.Lfix) & TextDecoder.Decode("", 63226) & WT.Panel & TextDecoder.Decode("", 63390) & CStr(KWIRE) & TextDecoder.Decode("", 62771)
            If PULTSTR <> 0 Then
                ' Capacity line for stage icpstag, the stage chosen in the search above.
                endline &= k1s & TextDecoder.Decode("", 61227) & CStr(icpstag) & TextDecoder.Decode("", 63347) + CStr(Math.Round(tb.PultGEO(icpstag), 3)) & TextDecoder.Decode("", 63365) & CStr(Math.Round(tb.PultSTR(icpstag), 3)) & TextDecoder.Decode("", 59936) & CStr(tb.Spacing) & TextDecoder.Decode("", 58653) & CStr(Math.Round(PULTSTR, 3)) & TextDecoder.Decode("", 63226) & WT.Material & TextDecoder.Decode("", 59273) & WT.Panel & TextDecoder.Decode("", 62771)
            Else
                endline &= k1s & TextDecoder.Decode("", 59759)
            End If
        End If
        Dim temp19 As String = ""
        If tb.IsSlave = True Then
            temp19 = TextDecoder.Decode("", 60678)
        End If
        ' A tieback tied to a heel block, not ending on a wall and with a valid connection index,
        ' has its stiffness field replaced by the result of
        ' RakersAdjustAbyL_ForHeelblocksTiebacks, which receives KWIRE, the footing and endline.
        ' Every other tieback writes KWIRE.
        If tb.IsConnectedToHeelBlock = True And tb.WallIndexEnd < 0 And tb.HeelBlockConnectionIndex >= 0 Then
            Dim MySingleAdjustedAngleAF As Double = 0
            MySingleAdjustedAngleAF = RakersAdjustAbyL_ForHeelblocksTiebacks(tb, wl.FootingList(tb.HeelBlockConnectionIndex), KWIRE, wl, endline, k1s, gp)
            res29 = k1s & TextDecoder.Decode("", 58298) _
& wpt & TextDecoder.Decode("", 63226) _
& wlv & TextDecoder.Decode("", 63226) _
& CStr(tb.Elevation) & TextDecoder.Decode("", 63226) _
& pstag & TextDecoder.Decode("", 63226) _
& CStr(MySingleAdjustedAngleAF) & TextDecoder.Decode("", 63226) _
& CStr(prestress) & TextDecoder.Decode("", 63226) _
& CStr(Pre) & TextDecoder.Decode("", 60587) _
& CStr(PULTSTR) _
& temp19 _
& TextDecoder.Decode("", 62375)
        Else
            ' Data fields in order: wpt, wlv, Elevation, pstag, stiffness, prestress, Pre, PULTSTR
            ' and the slave tag.
            res29 = k1s & TextDecoder.Decode("", 58298) _
& wpt & TextDecoder.Decode("", 63226) _
& wlv & TextDecoder.Decode("", 63226) _
& CStr(tb.Elevation) & TextDecoder.Decode("", 63226) _
& pstag & TextDecoder.Decode("", 63226) _
& CStr(KWIRE) & TextDecoder.Decode("", 63226) _
& CStr(prestress) & TextDecoder.Decode("", 63226) _
& CStr(Pre) & TextDecoder.Decode("", 60587) _
& CStr(PULTSTR) _
& temp19 _
& TextDecoder.Decode("", 62375)
        End If

        Return res29
    End Function
    ''' <summary>
    ''' Builds a beam record from the two end names and locations, elevation, angle, ImpID and a
    ''' stiffness rounded to 6 decimals.
    ''' </summary>
    Public Function PAR_GEN_BEAM(ByRef ename_start As String, ByRef start_loc As String, ByVal z As Double, ByVal theta As Double, ByVal ImpID As String, ByVal stiff As Double, ByVal ename_end As String, ByVal end_loc As String, ByVal UseAncOrLines As Boolean) As String
        Dim res29 As String = ""

        If UseAncOrLines = True Then res29 = TextDecoder.Decode("", 60780)
        ' res29 is read on the right-hand side, so the suffix set when UseAncOrLines is true lands
        ' after end_loc; otherwise it adds an empty string there.
        res29 = TextDecoder.Decode("", 58144) _
& ename_start & TextDecoder.Decode("", 59768) _
& start_loc & TextDecoder.Decode("", 59768) _
& CStr(z) & TextDecoder.Decode("", 59768) _
& CStr(theta) & TextDecoder.Decode("", 59768) _
& ImpID & TextDecoder.Decode("", 59768) _
& CStr(Math.Round(stiff, 6)) & TextDecoder.Decode("", 59768) _
& ename_end & TextDecoder.Decode("", 59768) _
& end_loc & res29 _
& TextDecoder.Decode("", 63343)

        Return res29
    End Function
    ''' <summary>
    ''' Returns a wall thickness value and writes its trace to endline when FootingLoadFactors is
    ''' disabled. One path turns the stiffness from PAR_GEN_WALL_I into a thickness, and the other
    ''' takes ReturnEffectiveWallAxisymThick directly.
    ''' </summary>
    Public Function PAR_GEN_WALL_TH(ByRef tb As WallDesign.Wall, ByRef DistofElements As Double, ByVal ii As Integer, ByRef gp As ProjectInfoHelper.ProjectInfo2, ByRef endline As String, ByVal ImpID As String, ByRef UseFactorsForStiffness As Boolean, ByVal vv As Integer, ByRef mySheetName As WallAnalysis.RetainingWall, ByRef plane As CountryLookup.ProjectModel, ByRef WT_isInsideCorner As Boolean) As Double
        Dim res29 As Double
        Dim kwall As Double
        Dim temp18 As String = ""
        Dim useI As Boolean = True
        Select Case vv
            Case 2
                If WT_isInsideCorner = True Then
                    useI = True
                End If
        End Select
        If useI = True Then
            kwall = PAR_GEN_WALL_I(tb, ii, DistofElements, gp, temp18, ImpID, UseFactorsForStiffness, plane)
            ' Thickness from stiffness is (0.4 / 0.57 * kwall) raised to 1 / 0.083, e.g. kwall
            ' 1.425 gives 1.0 ^ 12.05 = 1.
            res29 = ((0.4 / 0.57 * kwall) ^ (1 / 0.083))
            If FootingLoadFactors.IsEnabled = False Then
                ' This path replaces endline with the text from PAR_GEN_WALL_I, while the other
                ' path appends to whatever endline already holds.
                endline = temp18 & ImpID & TextDecoder.Decode("", 62196)
                endline &= ImpID & TextDecoder.Decode("", 61378) & CStr(Math.Round(kwall, 5)) & TextDecoder.Decode("", 62766) & CStr(Math.Round(res29, 5)) & TextDecoder.Decode("", 63505) & gp.Panel & TextDecoder.Decode("", 63567)
            End If
        Else
            Dim temp17 As String
            ' Whatever text the thickness call leaves in temp17 is appended to endline below.
            res29 = ReturnEffectiveWallAxisymThick(tb, DistofElements, True, mySheetName.L, temp17, mySheetName, plane.GeneralInfo)
            If FootingLoadFactors.IsEnabled = False Then
                endline = endline & ImpID & TextDecoder.Decode("", 62255)
                endline = endline & temp17
            End If
        End If
        Return res29
    End Function
End Module
